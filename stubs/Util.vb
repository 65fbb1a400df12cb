' Stand-in for the ERP's utility library NSGUTIL, which can't be had here.
Namespace NSGUTIL

    Public Class Util

        ''' <summary>
        ''' Stands in for the ERP telling which company it has open: Direc stays when it names an
        ''' existing folder, else the current directory; DirExe is the program's folder; Comun and
        ''' NameEmp are the code and first line of the first total&lt;NN&gt;.gnt in Direc.
        ''' </summary>
        Public Sub LocalizaEMpresa(owner As Object, ByRef Direc As String, ByRef DirExe As String, ByRef Comun As String, ByRef NameEmp As String)
            If String.IsNullOrEmpty(Direc) OrElse Not Directory.Exists(Direc) Then Direc = Directory.GetCurrentDirectory()
            DirExe = AppDomain.CurrentDomain.BaseDirectory
            Comun = ""
            NameEmp = ""
            For code = 1 To 99
                Dim company = Path.Combine(Direc, "total" & Format(code, "00") & ".gnt")
                If File.Exists(company) Then
                    Comun = Format(code, "00")
                    NameEmp = Trim(If(File.ReadLines(company).FirstOrDefault(), ""))
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>concepto becomes the trimmed text after the code on the line whose first
        ''' length characters are the code, and "" when no line has it.</summary>
        Public Sub OpenConceptos(fileName As String, code As String, length As Integer, flag1 As Boolean, ByRef concepto As String,
                                 flag2 As Boolean, owner As Object, flag3 As Boolean, flag4 As Boolean)
            concepto = ""
            For Each line In File.ReadAllLines(fileName, System.Text.Encoding.UTF8)
                If line.Length >= length AndAlso line.Substring(0, length) = code Then
                    concepto = Trim(line.Substring(length))
                    Exit For
                End If
            Next
        End Sub

    End Class

End Namespace
