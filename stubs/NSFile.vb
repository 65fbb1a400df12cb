' Stand-in for the ERP's table library NSNFileControL, which can't be had here.
' A table is a UTF-8 text file <name>.nsd: line 1 holds the field names, tab-separated; every
' further non-blank line is one record, tab-separated.
Imports System.Globalization

Namespace NSNFileControL

    Public Class NSFile
        Private _names As String() = New String() {}
        Private _records As New List(Of String())
        Private _kept As New List(Of String())
        Private _position As Integer

        ''' <summary>Loads the table; ".nsd" is added when the name has no extension.</summary>
        Public Sub OpenFile(fileName As String, folder As String)
            If Path.GetExtension(fileName) = "" Then fileName &= ".nsd"
            Dim lines = File.ReadAllLines(fileName, System.Text.Encoding.UTF8)
            _names = If(lines.Length > 0, lines(0).Split(ControlChars.Tab), New String() {})
            _records = lines.Skip(1).Where(Function(l) Trim(l) <> "").Select(Function(l) l.Split(ControlChars.Tab)).ToList()
            Filter("")
        End Sub

        ''' <summary>Field n of the current record, counted from 1; "" past the last.</summary>
        Public Function KField(n As Integer, x As Object) As String
            Dim record = _kept(_position)
            Return If(n >= 1 AndAlso n <= record.Length, record(n - 1), "")
        End Function

        Public Function Fields(name As String) As String
            Return KField(FieldIndex(name) + 1, 0)
        End Function

        Private Function FieldIndex(name As String) As Integer
            For i = 0 To _names.Length - 1
                If String.Equals(Trim(_names(i)), Trim(name), StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New ArgumentException("Unknown field: " & name)
        End Function

        ''' <summary>"" keeps every record; else "field op value" with op one of &gt;=, &lt;=, &lt;&gt;, =, &gt;, &lt;.</summary>
        Public Sub Filter(expression As String)
            _position = 0
            If Trim(expression) = "" Then
                _kept = New List(Of String())(_records)
                Return
            End If
            Dim at = expression.IndexOfAny("<>=".ToCharArray())
            Dim op = expression.Substring(at, 1)
            If at + 1 < expression.Length AndAlso {"<=", ">=", "<>"}.Contains(expression.Substring(at, 2)) Then op = expression.Substring(at, 2)
            Dim index = FieldIndex(expression.Substring(0, at))
            Dim value = Trim(expression.Substring(at + op.Length))
            _kept = _records.Where(Function(r) Compares(Compare(If(index < r.Length, r(index), ""), value), op)).ToList()
        End Sub

        Private Shared Function Compare(left As String, right As String) As Integer
            Dim formats = {"dd/MM/yy", "dd-MM-yy", "dd/MM/yyyy"}
            Dim leftDate, rightDate As Date
            Dim leftNumber, rightNumber As Double
            If Date.TryParseExact(Trim(left), formats, CultureInfo.InvariantCulture, DateTimeStyles.None, leftDate) AndAlso
               Date.TryParseExact(right, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, rightDate) Then
                Return leftDate.CompareTo(rightDate)
            End If
            If Double.TryParse(Trim(left), leftNumber) AndAlso Double.TryParse(right, rightNumber) Then Return leftNumber.CompareTo(rightNumber)
            Return String.Compare(Trim(left), right, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function Compares(result As Integer, op As String) As Boolean
            Select Case op
                Case ">=" : Return result >= 0
                Case "<=" : Return result <= 0
                Case "<>" : Return result <> 0
                Case ">" : Return result > 0
                Case "<" : Return result < 0
                Case Else : Return result = 0
            End Select
        End Function

        Public Sub MoveFirst()
            _position = 0
        End Sub

        Public Sub MoveNext()
            _position += 1
        End Sub

        Public ReadOnly Property Eof As Boolean
            Get
                Return _position >= _kept.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return _kept.Count
            End Get
        End Property

        Public Sub CloseDB()
            _records.Clear()
            _kept.Clear()
            _position = 0
        End Sub
    End Class

End Namespace
