' Copies single customer or article records from the Ges10 .nsd files into per-company SQLite
' tables, and holds helpers for the tray clock. Each copy deletes the existing rows for a code and
' then reinserts them. The B_Bloc functions build that INSERT text from whatever record the shared
' file objects currently hold, so X_Addcli and X_AddArtic must open, filter and position those
' objects before calling them. All statements run through the shared FLite command on cnSQL. The
' remaining members find a process by name, test the sync day and hour window, edit the Windows
' Run key and hide the form once a module is set.
Imports System.Security.AccessControl
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports NSNFileControL
Imports System.Data.SQLite
Partial Public Class PrinciPal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' cargae un registro de cliente en la base de bdatos desde Ges10
    ''' </summary>
    Public Sub X_Addcli(ByVal NumEmp As String, ByVal CodCli As String)
        Dim Elsql As String
        ' The file name is built from the company number, so NumEmp "3" opens Z_Droid.Direc &
        ' "\ges103.nsd".
        _customerFile.OpenFile(Z_Droid.Direc & "\ges10" & NumEmp & ".nsd", Z_Droid.Direc)
        _customerFile.Filter("")
        ' Only codigo is a parameter; the table name comes from NumEmp, and a Nothing CodCli is
        ' sent as "".
        Elsql = "DELETE FROM  clients_" & NumEmp & " WHERE codigo= @codigo"
        FLite = New SQLiteCommand(Elsql, cnSQL)
        FLite.Parameters.AddWithValue("@codigo", If(CodCli, ""))
        FLite.ExecuteNonQuery()
        FLite.Dispose()

        ' B_BlocClientes reads the current record of _customerFile, so this filter must come
        ' before it.
        _customerFile.Filter("codigo = " & CodCli)
        ' When Ges10 has no match, the SQLite row stays deleted and nothing is reinserted; the
        ' file is closed before leaving.
        If _customerFile.RecordCount = 0 Then _customerFile.CloseDB() : Exit Sub
        ' This INSERT is complete text built by DatoToSQL, so the command carries no parameters.
        Elsql = B_BlocClientes(NumEmp)
        FLite = New SQLiteCommand(Elsql, cnSQL)
        FLite.ExecuteNonQuery()
        FLite.Dispose()
        _customerFile.CloseDB()

    End Sub

    ''' <summary>
    ''' Same delete-then-reinsert pattern as X_Addcli, but over three source files and three tables:
    ''' one articles_ row, plus one arpvp_ row per price record and one aralm_ row per stock record.
    ''' </summary>
    Public Sub X_AddArtic(ByVal NumEmp As String, ByVal CodArtic As String)
        Dim Elsql As String
        ArtiC.OpenFile(Z_Droid.Direc & "\artic" & NumEmp & ".nsd", Z_Droid.Direc)
        _stockFile.OpenFile(Z_Droid.Direc & "\aralm" & NumEmp & ".nsd", Z_Droid.Direc)
        _articlePriceFile.OpenFile(Z_Droid.Direc & "\arpvp" & NumEmp & ".nsd", Z_Droid.Direc)


        ArtiC.Filter("")
        ArtiC.MoveFirst()
        _stockFile.Filter("")
        _stockFile.MoveFirst()
        _articlePriceFile.Filter("")
        _stockFile.MoveFirst()

        ' Price and stock rows are keyed by codearticle, so all rows for the article are cleared,
        ' whatever their number.
        Elsql = "DELETE FROM  articles_" & NumEmp & " WHERE codigo= @codigo"
        FLite = New SQLiteCommand(Elsql, cnSQL)
        FLite.Parameters.AddWithValue("@codigo", If(CodArtic, ""))
        FLite.ExecuteNonQuery()
        FLite.Dispose()

        Elsql = "DELETE FROM  arpvp_" & NumEmp & " WHERE codearticle= @codearticle"
        FLite = New SQLiteCommand(Elsql, cnSQL)
        FLite.Parameters.AddWithValue("@codearticle", If(CodArtic, ""))
        FLite.ExecuteNonQuery()
        FLite.Dispose()

        Elsql = "DELETE FROM  aralm_" & NumEmp & " WHERE codearticle= @codearticle"
        FLite = New SQLiteCommand(Elsql, cnSQL)
        FLite.Parameters.AddWithValue("@codearticle", If(CodArtic, ""))
        FLite.ExecuteNonQuery()
        FLite.Dispose()

        ArtiC.Filter("codigo del articulo= " & CodArtic)
        ' With no article found, all three files are closed, and the price and stock rows deleted
        ' above stay deleted.
        If ArtiC.RecordCount = 0 Then ArtiC.CloseDB() : _stockFile.CloseDB() : _articlePriceFile.CloseDB() : Exit Sub

        Elsql = B_BlocArticulos(NumEmp)
        FLite = New SQLiteCommand(Elsql, cnSQL)
        FLite.ExecuteNonQuery()
        FLite.Dispose()


        ' Each filter string names its field as that source file spells it, so the three filters
        ' are not interchangeable.
        _articlePriceFile.Filter("codigo articulo = " & CodArtic)
        _articlePriceFile.MoveFirst()
        ' Each pass inserts the current price record, so B_BlocArticulosPrecios must run before
        ' MoveNext; with no matching prices the loop inserts nothing.
        Do While Not _articlePriceFile.Eof

            Elsql = B_BlocArticulosPrecios(NumEmp)
            FLite = New SQLiteCommand(Elsql, cnSQL)
            FLite.ExecuteNonQuery()
            FLite.Dispose()

            _articlePriceFile.MoveNext()
        Loop

        _stockFile.Filter("codigo del artículo = " & CodArtic)
        _stockFile.MoveFirst()
        Do While Not _stockFile.Eof

            ' One aralm_ row per matching stock record, built from the record the loop is standing
            ' on.
            Elsql = B_BlocArticulosAlmacenes(NumEmp)
            FLite = New SQLiteCommand(Elsql, cnSQL)
            FLite.ExecuteNonQuery()
            FLite.Dispose()

            _stockFile.MoveNext()
        Loop

        ArtiC.CloseDB()
        _stockFile.CloseDB()
        _articlePriceFile.CloseDB()

    End Sub


    ''' <summary>
    ''' Builds one INSERT from the current _customerFile record, so the caller must have
    ''' positioned it first.
    ''' </summary>
    Public Function B_BlocClientes(ByVal NUmEMp As String) As String
        ' The three codes start at "01" and are replaced only when the file field's numeric value
        ' is above 1; a field of "0" or "1" keeps "01", and "3" is taken as read.
        Dim CodAGente As String = "01"
        Dim CodFPago As String = "01"
        Dim CodTIPOPVP As String = "01"

        If DatNumeric(_customerFile.KField(25, 0)) > 1 Then CodAGente = _customerFile.KField(25, 0)
        If DatNumeric(_customerFile.KField(23, 0)) > 1 Then CodFPago = _customerFile.KField(23, 0)
        If DatNumeric(_customerFile.KField(40, 0)) > 1 Then CodTIPOPVP = _customerFile.KField(40, 0)

        ' Values follow the column list position by position, so adding a column means adding its
        ' value at the same place; banco is the four fields 16 to 19 joined with +.
        B_BlocClientes = "INSERT INTO  clients_" & NUmEMp & "(agente,fpago,tipopvp,dtoespecial,dtolineal,codigo,nombre,rsocial,NIFCIF,cbarras,direccion,poblacion,provincia,tlf,email,contactar,banco,cp,pais,movil,bloqueado) values (" & _
        DatoToSQL(CodAGente) & "," & DatoToSQL(CodFPago) & "," & DatoToSQL(CodTIPOPVP) & "," & DatoToSQL(_customerFile.KField(27, 0)) & "," & DatoToSQL(_customerFile.KField(26, 0)) & _
         "," & DatoToSQL(_customerFile.KField(1, 0)) & "," & DatoToSQL(_customerFile.KField(2, 0)) & "," & DatoToSQL(_customerFile.KField(45, 0)) & "," & DatoToSQL(_customerFile.KField(35, 0)) & "," & DatoToSQL(_customerFile.KField(44, 0)) & _
            "," & DatoToSQL(_customerFile.KField(4, 0)) & "," & DatoToSQL(_customerFile.KField(5, 0)) & "," & DatoToSQL(_customerFile.KField(6, 0)) & "," & DatoToSQL(_customerFile.KField(11, 0)) & "," & DatoToSQL(_customerFile.KField(22, 0)) & _
            "," & DatoToSQL((_customerFile.KField(15, 0))) & "," & DatoToSQL(_customerFile.KField(16, 0) + _customerFile.KField(17, 0) + _customerFile.KField(18, 0) + _customerFile.KField(19, 0)) & "," & DatoToSQL(_customerFile.KField(8, 0)) & _
            "," & DatoToSQL(_customerFile.KField(7, 0)) & "," & DatoToSQL(_customerFile.KField(14, 0)) & "," & DatoToSQL(_customerFile.KField(47, 0)) & ");"

    End Function

    Public Function B_BlocArticulosAlmacenes(ByVal numemp As String) As String
        ' Reads the current _stockFile record: fields 1, 8 and 3 become codearticle, almacen and
        ' existencias.
        B_BlocArticulosAlmacenes = "INSERT INTO aralm_" & numemp & "(codearticle,almacen,existencias) values (" & DatoToSQL(_stockFile.KField(1, 0)) & "," & DatoToSQL(_stockFile.KField(8, 0)) & "," & DatoToSQL(_stockFile.KField(3, 0)) & ");"
    End Function

    Public Function B_BlocArticulosPrecios(ByVal numemp As String) As String
        ' Reads the current _articlePriceFile record, writing fields 5, 4, 10 and 1 in the column
        ' order given.
        B_BlocArticulosPrecios = "INSERT INTO arpvp_" & numemp & "(descuento,pvp,tipopvp,codearticle) values (" & DatoToSQL(_articlePriceFile.KField(5, 0)) & "," & DatoToSQL(_articlePriceFile.KField(4, 0)) & "," & DatoToSQL(_articlePriceFile.KField(10, 0)) & "," & DatoToSQL(_articlePriceFile.KField(1, 0)) & ");"
    End Function

    Public Function B_BlocApuntes(ByVal NumEmp As String) As String

        'fecha,tipo,documento,almacen,codearticle,uds,precio,descuento,ivaigic,codcliente 

        B_BlocApuntes = "INSERT INTO apunt_" & NumEmp & "(fecha,tipo,documento,almacen,codearticle,uds,precio,descuento,ivaigic,codcliente) values (" & DatoToSQL(CFECHAChange(ApunT.KField(11, 0))) & "," & DatoToSQL(ApunT.KField(14, 0)) & "," & DatoToSQL(ApunT.KField(10, 0)) & "," & DatoToSQL(ApunT.KField(8, 0)) & "," & DatoToSQL(ApunT.KField(2, 0)) & _
        "," & DatoToSQL(ApunT.KField(3, 0)) & "," & DatoToSQL(ApunT.KField(4, 0)) & "," & DatoToSQL(ApunT.KField(5, 0)) & "," & DatoToSQL(ApunT.KField(37, 0)) & "," & DatoToSQL(ApunT.KField(12, 0)) & ");"

    End Function

    ''' <summary>
    ''' bloque sql para aquivo de articulos
    ''' </summary>
    Public Function B_BlocArticulos(ByVal numemp As String) As String


        ' Every value comes from ArtiC's current record by field index, except observaciones,
        ' which is read by field name.
        B_BlocArticulos = "INSERT INTO articles_" & numemp & "(codigo,cbarras,cbarrasbulto,descripcion,refprov,familia,subfamilia,marca,aiem,bloqueo,ivaigicventa,ivaigiccompra,motivo,observaciones,udsbulto) values (" & _
        DatoToSQL(ArtiC.KField(1, 0)) & "," & DatoToSQL(ArtiC.KField(44, 0)) & "," & DatoToSQL(ArtiC.KField(45, 0)) & "," & DatoToSQL(ArtiC.KField(2, 0)) & "," & _
        DatoToSQL(ArtiC.KField(3, 0)) & "," & DatoToSQL(ArtiC.KField(26, 0)) & "," & DatoToSQL(ArtiC.KField(36, 0)) & "," & DatoToSQL(ArtiC.KField(53, 0)) & "," & _
        DatoToSQL(ArtiC.KField(79, 0)) & "," & DatoToSQL(ArtiC.KField(42, 0)) & "," & DatoToSQL(ArtiC.KField(39, 0)) & "," & _
        DatoToSQL(ArtiC.KField(69, 0)) & "," & DatoToSQL(ArtiC.KField(43, 0)) & "," & DatoToSQL(ArtiC.Fields("observaciones")) & "," & DatoToSQL(ArtiC.KField(40, 0)) & ");"
    End Function


    ''' <summary>
    ''' True when any running process is named "BelriRo"; ProcessName has no ".exe", and = compares
    ''' case-sensitively under the default Option Compare Binary.
    ''' </summary>
    Public Function IFOpenMyExe() As Boolean
        Dim Abierto As Boolean = False
        Dim theProc As Process
        ' The loop visits every process and does not stop at the first match; it only sets
        ' Abierto.
        For Each theProc In System.Diagnostics.Process.GetProcesses()
            If Not (theProc Is Nothing) Then
                ' A process that ends while the list is read has no name left to read.
                Try
                    If theProc.ProcessName = "BelriRo" Then Abierto = True
                Catch ex As InvalidOperationException
                End Try

            End If

        Next theProc

        IFOpenMyExe = Abierto
    End Function

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged


    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

    End Sub

    ''' <summary>
    ''' Returns True only when both the day check and the hour check pass.
    ''' </summary>
    Public Function TestOkSinC() As Boolean
        Dim DiaOk As Boolean
        Dim HoraOk As Boolean

        ' A "8" anywhere in DiasToSinC passes the day check for any weekday.
        If InStr(DiasToSinC, "8") Then DiaOk = True
        ' The settings number the days from Monday 1 to Sunday 7, as Weekday does counting from
        ' Monday; today's number is searched for inside DiasToSinC.
        If InStr(DiasToSinC, Weekday(DateTime.Today, FirstDayOfWeek.Monday)) Then DiaOk = True

        ' Hour and minute are zero-padded and compared as text; at 9:05 the text is "09:05",
        ' compared character by character with DHoraToSinc and HHoraToSinC, such as "08:00 ".
        If Format(TimeOfDay.Hour, "00") & ":" & Format(TimeOfDay.Minute, "00") >= DHoraToSinc And Format(TimeOfDay.Hour, "00") & ":" & Format(TimeOfDay.Minute, "00") <= HHoraToSinC Then HoraOk = True

        ' Both flags start False, so failing either check makes the result False.
        TestOkSinC = DiaOk And HoraOk
    End Function

    ''' <summary>
    ''' True writes the executable path under the current user's Run key, named by ProductName;
    ''' False removes that value. Any registry error is swallowed, so the caller gets no sign of
    ''' failure.
    ''' </summary>
    Public Sub IniciaWithWindows(ByVal Bcrear As Boolean)
        Dim NameApps As String = System.Windows.Forms.Application.ProductName

        Try
            'Creamos un registry key en la dirección: CurrentUser a través de Registry para poder escribir en el registro.

            'rkApp  es el rama usada para hacer comparaciones
            Dim rkApps As RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", RegistryKeyPermissionCheck.ReadWriteSubTree)

            Select Case Bcrear
                Case False
                    ' GetValue with a "" default turns a missing value into "", so DeleteValue
                    ' runs only when the name exists and cannot fail for lack of it.
                    If rkApps.GetValue(NameApps, "").ToString <> "" Then
                        rkApps.DeleteValue(NameApps)
                    End If

                Case True
                    rkApps.SetValue(NameApps, System.Windows.Forms.Application.ExecutablePath)
            End Select

            rkApps.Close()
            rkApps = Nothing

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Runs on each tick until Z_Droid.ModuloEXE_operation reads as a non-zero number; Val turns
    ''' empty or non-numeric text into 0, which keeps waiting.
    ''' </summary>
    Private Sub TimerInicio_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerInicio.Tick


        If Val(Z_Droid.ModuloEXE_operation) <> 0 Then

            Me.Visible = False
            If Not IconoReloj.Visible Then IconoReloj.Visible = True
            ' Stopping the timer makes the hide-and-show-icon step happen only once.
            TimerInicio.Enabled = False
            Exit Sub
        End If
    End Sub
End Class
