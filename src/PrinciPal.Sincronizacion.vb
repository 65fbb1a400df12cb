' Reads LKdroid.ini settings, builds one SQLite database per configured company in the send
' folder, uploads each one to an FTP folder named after the registration number, and then
' downloads and deletes the order files left in its Pedidos subfolder. Configuracion_General loads
' the settings and starts a one-minute ClockTimer. ClockTimer_Tick counts those minutes and calls
' R_EjecutaTraspaso in silent mode, while the button handler calls it with message boxes.
' R_SincroNiZar is a lighter path: X_EjecutaModif applies the per-company change logs to the
' existing databases, an upload happens only when something changed, and orders are fetched either
' way. Much state is shared through fields: Z_Droid carries the folders, current company,
' registration number, database path and the TheEnd abort flag, and ComunSQL, EmpTrs and cnSQL are
' read across methods, so the current company must be set before an upload.
Imports LK_Data
Imports LKReadISOT.LK_ROutine
Imports Microsoft.Win32
Imports NSNFileControL._NSFile
Imports System.Data.SQLite
Imports System.IO
Imports System.Net
Imports System.Text


Partial Public Class PrinciPal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts the minute ticks that passed TestOkSinC since the last automatic transfer; it is
    ''' reset to 0 after each run.
    ''' </summary>
    Private _tickCount As Integer

    ''' <summary>
    ''' Quotes a value for direct insertion into SQL text by deleting every single quote, trimming,
    ''' and wrapping the result in quotes, so "O'Neil " becomes 'ONeil'.
    ''' </summary>
    Private Function DatoToSQL(valorDat As String) As String
        Dim valTmp As String

        valTmp = ""
        DatoToSQL = "''"
        valTmp = Replace(valorDat, "'", "")
        valTmp = "'" & Trim(valTmp) & "'"

        ' A value that holds a null character is replaced by an empty quoted literal rather than
        ' passed on.
        If InStr(valTmp, vbNullChar) > 0 Then valTmp = "''"

        DatoToSQL = valTmp

    End Function

    ''' <summary>
    ''' Must run before any transfer, because it sets Z_Droid.Direc and direcDroid, the company
    ''' list, the timer settings and the FTP server name that the other methods read.
    ''' </summary>
    Sub Configuracion_General()
        Dim INI As New cIniArray
        Dim Empresas As String
        Dim Util As New NSGUTIL.Util

        EmpTolDroid.Clear()
        If IFOpenMyExe() Then
        End If

        Util.LocalizaEMpresa(Nothing, Z_Droid.Direc, Z_Droid.DirExe, Z_Droid.Comun, Z_Droid.NameEmp)

        ' Z_Droid.Direc is replaced by the "Folder Company" value taken from the ini in the folder
        ' LocalizaEMpresa found, and the check below then reads the ini in that new folder.
        Z_Droid.Direc = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Folder Company", "")
        ' Comparing with " " treats an empty or blank setting as missing; in that case direcDroid
        ' is cleared and no other setting is loaded.
        If INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Folder Company", "") < " " Then
            Z_Droid.direcDroid = ""

        Else
            Z_Droid.direcDroid = Z_Droid.Direc

            Empresas = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Company", "")

            FoundEmp(Z_Droid.Direc, Empresas)

            Carga_Datos_del_IVA()
            ' Automatic mode also decides what the exit button and tray menu do; Val turns an
            ' empty setting into 0.
            Z_Droid.ModuloEXE_operation = Val(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Automatic", ""))

            fechahistoricoparatraspasar = _FechaLimiteHistorico(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "MovingHistory", ""))

            PvpToSend = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "PvPToSend", ""))

            DiasToSinC = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "AutoDayWeek", ""))
            TiemposToSinC = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Timer", ""))
            TiposTiemposToSinc = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "TypeTimer", ""))


            DHoraToSinc = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "TimeBegin", ""))
            HHoraToSinC = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "TimeEnd", ""))

            ' Start and end times may be stored with a "Horas" suffix, which is stripped so that
            ' only the number remains.
            DHoraToSinc = Replace(DHoraToSinc, "Horas", "")
            HHoraToSinC = Replace(HHoraToSinC, "Horas", "")


            FiltrostoSend = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "FiltrosEspeciales", ""))
            FiltrostoSend = Replace(FiltrostoSend, "|||", "")

            ModulosToSend = Trim(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "DatosTraspasos", ""))

            ' The 60000 ms interval makes each tick one minute, and ClockTimer_Tick counts its
            ' period in those minutes.
            ClockTimer.Enabled = True
            ClockTimer.Interval = 60000

            StatusLabel.Text = ""

            NombreFtpZalterio = Direccion_FTP_Servidor()
        End If

    End Sub

    ''' <summary>
    ''' Reorders a date string by position: characters 7-8, then 4-5, then 1-2, so "25/12/23"
    ''' becomes "231225".
    ''' </summary>
    Function CFECHAChange(fh As String) As String
        CFECHAChange = Mid(fh, 7, 2) & Mid(fh, 4, 2) & Mid(fh, 1, 2)
    End Function
    ''' <summary>
    ''' Reloads every setting after the modal configuration dialog closes, so changes take effect
    ''' without a restart.
    ''' </summary>
    Private Sub BotConfig_Click(sender As Object, e As EventArgs) Handles BotConfig.Click
        Dim Frm As New FrConfig
        Frm.ShowDialog()
        Frm = Nothing
        Configuracion_General()
    End Sub

    ''' <summary>
    ''' Returns the value whose name matches Valoresreg under the current user's Contanet_Gestion
    ''' settings key, ignoring case and surrounding spaces; it returns "" when the key or the name
    ''' is missing.
    ''' </summary>
    Private Function LeerRegistro(Valoresreg As String) As String
        Dim name As String
        Dim Key As RegistryKey
        Dim ClaveRegistro As String

        LeerRegistro = ""
        ClaveRegistro = "Software\NSN\Contanet_Gestion\Settings"


        ' Open the Registry sub key.
        Key = Registry.CurrentUser.OpenSubKey(ClaveRegistro, False)
        If Not Key Is Nothing Then

            ' Retrieve a list containing all the setting names.
            Dim names() As String = Key.GetValueNames()
            For Each name In names
                If UCase(Trim(Valoresreg)) = UCase(Trim(name)) Then
                    LeerRegistro = Key.GetValue(name)
                    Exit For
                Else
                    LeerRegistro = ""
                End If
            Next
            Key.Close()

        End If

    End Function
    ''' <summary>
    ''' SinComentario suppresses the message boxes for unattended runs from the timer. A TheEnd
    ''' value of -1 set by any step stops the remaining FTP steps.
    ''' </summary>
    Sub R_EjecutaTraspaso(Optional SinComentario As Boolean = False)
        Dim INI As New cIniArray
        Dim CarpetaEnvio As String
        Dim I As Integer


        Z_Droid.TheEnd = 0

        Barra.Visible = True

        ' Hyphens are removed from the registry number, so "123-456" becomes "123456" in both the
        ' file names and the FTP folder.
        Z_Droid.NumberReg = LeerRegistro("register")
        Z_Droid.NumberReg = Replace(Z_Droid.NumberReg, "-", "")

        CarpetaEnvio = ""

        CarpetaEnvio = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "FolderSend", "")

        ' A missing send folder is created when it is configured; a blank setting stops a run that
        ' shows messages.
        If Trim(CarpetaEnvio) < " " Then
            If Not SinComentario Then
                MsgBox("No puede continuar porque no ha asignado una carpeta donde almacenar las bases de datos para la tablet . 1002. Revise su configuración", MsgBoxStyle.Information)
                Exit Sub
            End If
        Else
            If Not System.IO.Directory.Exists(CarpetaEnvio) Then
                System.IO.Directory.CreateDirectory(CarpetaEnvio)
            End If
        End If

        If Dir(CarpetaEnvio, vbDirectory) = "" Then
            If Not SinComentario Then
                MsgBox("No puede continuar porque no es reconocible esta carpeta o directorio para almacenar los datos. Inc.1003. Revise su configuración", MsgBoxStyle.Information)
            End If
            Exit Sub
        End If

        '************************************************************************************
        FolderEmp = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Folder Company", "")
        ' The company setting is a dot-separated list such as "01.03", which gives {"01","03"};
        ' entries whose Val is 0, such as empty ones, are skipped below.
        EmpTrs = Split(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Company", ""), ".")

        BeginTraspaso = True

        For I = 0 To UBound(EmpTrs)
            If Val(EmpTrs(I)) > 0 Then
                Z_Droid.TheEnd = 0

                ' Direc is reset to the company folder on every pass, since the building steps
                ' read their sources through Z_Droid.
                Z_Droid.Direc = FolderEmp
                Z_Droid.Comun = EmpTrs(I)
                ComunSQL = EmpTrs(I)

                ' Each company gets its own database file named <register>_<company> in the send
                ' folder, for example Envio\123456_01.
                Z_Droid.Path = CarpetaEnvio & "\" & Z_Droid.NumberReg & "_" & ComunSQL
                CommandStringQLite = "Data Source=" & Z_Droid.Path & ";Version=3;"

                ' Only TipoSincro 0 rebuilds the databases; CrearBaseDD signals failure by setting
                ' TheEnd to -1, which ends the whole run.
                If TipoSincro = 0 Then
                    Call CrearBaseDD()
                    If Z_Droid.TheEnd = -1 Then
                        Z_Droid.TheEnd = 0
                        BeginTraspaso = False
                        Exit Sub
                    End If


                    Call CrearTablasDD()
                    Call IntroducirDatos()
                End If

            End If
        Next I


        ' The FTP steps run only while no step has set TheEnd to a non-zero value. When TipoSincro
        ' is not 0, no databases are built or uploaded, and orders are still downloaded.
        If Z_Droid.TheEnd = 0 Then
            If Not TestDirectorioFTP() Then
                CreaDirectorioFTP()
            End If
            If TipoSincro = 0 Then Call TraspasarFTP()
            Call _LeeListaFicherosFTP()
        End If

        If TipoSincro = 0 Then Call ModifSql()

        If Z_Droid.TheEnd = 0 Then
            ImgProg.Visible = False
            Barra.Visible = False
            StatusLabel.Text = "¡¡¡Proceso finalizado!!!" & vbCrLf & "Base de datos en " & Z_Droid.Path

            If Not SinComentario Then
                MsgBox("¡¡¡ PROCESO FINALIZADO CON EXITO!!!", MsgBoxStyle.Information)
            End If


        End If
        ' The flag is cleared on the normal path so that other code can tell that no transfer is
        ' in progress.
        BeginTraspaso = False

    End Sub

    ''' <summary>
    ''' Without automatic mode the process ends outright. Otherwise the form is only hidden behind
    ''' the tray icon, so ClockTimer keeps running the scheduled transfers.
    ''' </summary>
    Private Sub BotSalir_Click(sender As Object, e As EventArgs) Handles BotSalir.Click
        If Val(Z_Droid.ModuloEXE_operation) = 0 Then
            Me.Close()
            IniciaWithWindows(False)
            End

        Else
            Me.Visible = False
            If Not IconoReloj.Visible Then IconoReloj.Visible = True
            IniciaWithWindows(True)
        End If

    End Sub
    ''' <summary>
    ''' The timer is switched off during a manual run because DoEvents in the upload loop could
    ''' otherwise let a Tick start a second transfer inside this one.
    ''' </summary>
    Private Sub BotSincronizar_Click(sender As Object, e As EventArgs)

        ClockTimer.Enabled = False
        ImgProg.Visible = True
        ImgProg.Refresh()

        Call R_EjecutaTraspaso(False)

        ImgProg.Visible = False
        ClockTimer.Enabled = True

    End Sub


    ''' <summary>
    ''' Tests whether the registration number's folder exists on the server by listing it. Any
    ''' exception, whatever its cause, gives False.
    ''' </summary>
    Function TestDirectorioFTP() As Boolean

        Dim SERVER As String = NombreFtpZalterio
        Dim ERR As String
        Dim DirDowload As String = "downloadsDroid/" & Z_Droid.NumberReg

        Const Slider As String = "/"

        ' The server name is used as a prefix with no separator added, so it must already end with
        ' a slash for the URL to be well formed.
        Dim request As FtpWebRequest = CType(WebRequest.Create(SERVER &
                                             DirDowload & Slider), FtpWebRequest)
        Dim credentials As New NetworkCredential(elUser,
                                                 elPass)

        request.Credentials = credentials

        request.Method = WebRequestMethods.Ftp.ListDirectory

        Try
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()
            ERR = String.Empty  ' no error, hopefully
        Catch ex As Exception
            ERR = ex.Message
        End Try

        ' A non-blank error message means the listing failed.
        If Trim(ERR) > " " Then
            TestDirectorioFTP = False
            Exit Function
        Else
            TestDirectorioFTP = True

            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Creates the registration folder and its Pedidos and Pagos subfolders in that order; only a
    ''' failure on the first folder is reported, and failures on the subfolders are ignored.
    ''' </summary>
    Sub CreaDirectorioFTP()
        Dim SERVER As String = NombreFtpZalterio
        Dim ERR As String
        Dim DirDowload As String = "downloadsDroid/" & Z_Droid.NumberReg


        Dim request As FtpWebRequest = CType(WebRequest.Create(SERVER &
                                             DirDowload), FtpWebRequest)
        Dim credentials As New NetworkCredential(elUser,
                                                 elPass)

        request.Credentials = credentials
        request.Proxy = Nothing   ' added to overcome slow response times

        request.Method = WebRequestMethods.Ftp.MakeDirectory

        Try
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()
            ERR = String.Empty  ' no error, hopefully
        Catch ex As Exception
            ERR = ex.Message
        End Try

        ' if error then lets see what that error was, but we are expecting it to be our folder already exists...
        If Trim(ERR) > " " Then
            'si ya esta creado el direc
            MsgBox(ERR & vbCrLf & "Consulte con su servicio técnico . Inc.CreadirectoriosFTP.3001", MsgBoxStyle.Information)
        End If

        ' The subfolders are created even when the parent request failed, so a parent folder that
        ' already exists still gets its missing subfolders.
        request = CType(WebRequest.Create(SERVER &
                                             DirDowload & "/Pedidos"), FtpWebRequest)
        credentials = New NetworkCredential(elUser,
                                                 elPass)

        request.Credentials = credentials
        request.Proxy = Nothing   ' added to overcome slow response times

        request.Method = WebRequestMethods.Ftp.MakeDirectory

        Try
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()
            ERR = String.Empty  ' no error, hopefully
        Catch ex As Exception
            ERR = ex.Message
        End Try


        request = CType(WebRequest.Create(SERVER &
                                             DirDowload & "/Pagos"), FtpWebRequest)
        credentials = New NetworkCredential(elUser,
                                                 elPass)

        request.Credentials = credentials
        request.Proxy = Nothing   ' added to overcome slow response times

        request.Method = WebRequestMethods.Ftp.MakeDirectory

        Try
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()
            ERR = String.Empty  ' no error, hopefully
        Catch ex As Exception
            ERR = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Uploads each configured company's database file that exists locally. TheEnd is set to -1
    ''' when the send folder is missing or unusable.
    ''' </summary>
    Sub TraspasarFTP()
        Dim CarpetaEnvio As String
        Dim I As Integer
        Dim INI As New cIniArray

        ' This reads the ini from direcDroid, the folder Configuracion_General confirmed, while
        ' the company list below comes from Direc.
        CarpetaEnvio = INI.LeeINI(Z_Droid.direcDroid & "\LKdroid.ini", "Droid", "FolderSend", "")

        If Trim(CarpetaEnvio) < " " Then
            MsgBox("No puede continuar porque no ha asignado una carpeta donde almacenar las bases de datos para la tablet . 1002. Revise su configuración", MsgBoxStyle.Information)
            Z_Droid.TheEnd = -1
            Exit Sub
        End If


        If Dir(CarpetaEnvio, vbDirectory) = "" Then
            MsgBox("No puede continuar porque no es reconocible esta carpeta o directorio para almacenar los datos. Inc.1003. Revise su configuración", MsgBoxStyle.Information)
            Z_Droid.TheEnd = -1
            Exit Sub
        End If


        '************************************************************************************

        EmpTrs = Split(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Company", ""), ".")

        I = 0

        For I = 0 To UBound(EmpTrs)
            If Val(EmpTrs(I)) > 0 Then
                Z_Droid.TheEnd = 0

                Z_Droid.Comun = EmpTrs(I)
                ComunSQL = EmpTrs(I)

                Z_Droid.Path = CarpetaEnvio & "\" & Z_Droid.NumberReg & "_" & ComunSQL
                CommandStringQLite = "Data Source=" & Z_Droid.Path & ";Version=3;"

                ' Companies whose database was never built are skipped without any message.
                If Not Dir(Z_Droid.Path, vbArchive) = "" Then
                    Call CargaFicheroFTP(Z_Droid.Path)
                End If
            End If

        Next I

    End Sub
    ''' <summary>
    ''' The remote file name is rebuilt from NumberReg and ComunSQL rather than taken from
    ''' ElArchivo, so the caller must set ComunSQL to the company of that file first.
    ''' </summary>
    Sub CargaFicheroFTP(ByVal ElArchivo As String)
        Dim SERVER As String = NombreFtpZalterio
        Dim DirDowload As String = "downloadsDroid/" & Z_Droid.NumberReg
        Dim request As FtpWebRequest = CType(WebRequest.Create(SERVER & DirDowload & "/" & Z_Droid.NumberReg & "_" & ComunSQL), FtpWebRequest)
        request.Proxy = Nothing
        request.Credentials = New NetworkCredential(elUser, elPass)
        request.Method = WebRequestMethods.Ftp.UploadFile

        BarraS.Visible = True
        BarraS.Minimum = 1
        BarraS.Maximum = 100

        StatusLabel.Text = "Traspasando al Servidor"
        StatusLabel.Refresh()


        Try
            ' Read the file and upload
            Dim FileConte() As Byte = System.IO.File.ReadAllBytes(ElArchivo)
            Dim dataStream As System.IO.Stream = request.GetRequestStream()


            ' The bar's maximum becomes the byte count plus one so that the Value zy+1 stays in
            ' range; an empty file keeps the maximum of 100.
            If FileConte.Length > 0 Then
                BarraS.Maximum = FileConte.Length + 1
            End If

            Dim XX As Integer
            ' Writes 1024-byte blocks. A 2500-byte file gives zy = 0, 1024, 2048 with writes of
            ' 1024, 1024 and 452 bytes; when the length is a multiple of 1024 the last pass has XX
            ' = 0 and writes nothing.
            For zy = 0 To FileConte.Length Step 1024
                BarraS.Value = zy + 1
                XX = FileConte.Length - zy
                If XX > 1024 Then XX = 1024
                If XX > 0 Then
                    dataStream.Write(FileConte, zy, XX)
                    Application.DoEvents()
                End If
            Next


            dataStream.Dispose()
            dataStream.Close()

        Catch ex As Exception
            MsgBox(ex.Message & ". El Archivo no pudo ser enviado, intente en otro momento")
        End Try

        BarraS.Visible = False

    End Sub

    ''' <summary>
    ''' Downloads every order listed in the server's Pedidos folder into the local send folder, then
    ''' deletes from the server only those orders that now have a local copy, so the rest stay for
    ''' the next run.
    ''' </summary>
    Sub _LeeListaFicherosFTP()
        Dim NameLKServer As String
        Dim NameDirectory As String
        Dim INI As New cIniArray
        Dim listaFiles As String
        Dim Pedidos() As String
        Dim I As Long = 0
        ' The send folder is read with a trailing backslash so that order names can be appended
        ' directly.
        Dim CarpetaLocal = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "FolderSend", "") & "\"
        Dim nDo As Integer

        NameLKServer = NombreFtpZalterio

        NameDirectory = "downloadsDroid/" & Z_Droid.NumberReg & "/Pedidos/"

        Dim request As FtpWebRequest =
     CType(FtpWebRequest.Create(NameLKServer & NameDirectory),
          FtpWebRequest)

        request.Proxy = Nothing
        request.Credentials = New NetworkCredential(elUser, elPass)
        request.Method = WebRequestMethods.Ftp.ListDirectory

        Dim reader As StreamReader

        Try
            reader = New StreamReader(request.GetResponse().GetResponseStream())
            listaFiles = reader.ReadToEnd()

            reader.Close()

            ' Splitting on CRLF usually leaves an empty last entry, which the blank-name test
            ' below skips.
            Pedidos = Split(listaFiles, vbCrLf)
        Catch ex As Exception
            ' A failed listing, for example when the folder is missing, ends the method silently
            ' with nothing downloaded or deleted.
            Exit Sub
        End Try

        For I = 0 To UBound(Pedidos)
            StatusLabel.Text = "Traspasando Desde el Servidor El Pedido: " & Pedidos(I)
            Call _GaugeBar(Barra, 1, UBound(Pedidos), I + 1, Color.Aquamarine)
            Application.DoEvents()

            ' Names that would resolve outside the local folder are neither downloaded nor
            ' deleted.
            If Not Trim(Pedidos(I)) = Nothing AndAlso NombreEnCarpeta(CarpetaLocal, Pedidos(I)) Then

                ' A download exception is not caught here, so it leaves this method before the
                ' delete pass and passes up to the caller.
                _DescargarFicheroFTP(Pedidos(I))

                ' A missing or empty local file means the order may not have been fully uploaded
                ' yet. The loop retries up to five more times, checking before each retry, so
                ' there are at most six attempts in all.
                If (Dir(CarpetaLocal & Pedidos(I), vbArchive) = "") OrElse (FileLen(CarpetaLocal & Pedidos(I)) = 0) Then

                    nDo = 0
                    Do While nDo < 5

                        If (Dir(CarpetaLocal & Pedidos(I), vbArchive) <> "") AndAlso (FileLen(CarpetaLocal & Pedidos(I)) <> 0) Then
                            Exit Do
                        End If
                        'SE DA LA POSIBILIDAD DE QUE NO SE SUBA A TIEMPO
                        nDo = nDo + 1
                        _DescargarFicheroFTP(Pedidos(I))
                    Loop

                End If

            End If

        Next I

        For I = 0 To UBound(Pedidos)
            StatusLabel.Text = "Eliminando del Servidor El Pedido :" & Pedidos(I)
            Call _GaugeBar(Barra, 1, UBound(Pedidos), I + 1, Color.Purple)
            If Not Trim(CarpetaLocal & Pedidos(I)) = Nothing AndAlso NombreEnCarpeta(CarpetaLocal, Pedidos(I)) Then
                ' Deletion depends only on a local file with that name existing; a failed delete
                ' leaves the order on the server.
                If Not Dir(CarpetaLocal & Pedidos(I), vbArchive) = "" Then
                    _EliminarFicherosFTP(Pedidos(I))

                End If


            End If

        Next I

    End Sub
    ''' <summary>
    ''' There is no Try here: a failed download throws to the caller. The file is read as UTF-8 text
    ''' and rewritten as UTF-8, overwriting any local copy with that name; an empty order, not
    ''' uploaded yet, writes no file.
    ''' </summary>
    Sub _DescargarFicheroFTP(ByVal elfichero As String)

        Dim INI As New cIniArray
        Dim FicheroLocal As String

        Dim NameLKServer As String
        Dim NameDirectory As String

        Dim carpetaLocal As String = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "FolderSend", "") & "\"
        ' The same folder check as the caller is repeated so that direct callers also cannot write
        ' outside the send folder.
        If Not NombreEnCarpeta(carpetaLocal, elfichero) Then Exit Sub

        FicheroLocal = carpetaLocal & elfichero

        NameLKServer = NombreFtpZalterio

        NameDirectory = "downloadsDroid/" & Z_Droid.NumberReg & "/Pedidos/" & elfichero

        Dim request As FtpWebRequest =
     CType(FtpWebRequest.Create(NameLKServer & NameDirectory),
          FtpWebRequest)

        request.Proxy = Nothing

        Dim credentials As New NetworkCredential(elUser,
                                                 elPass)

        request.Credentials = credentials
        request.Method = WebRequestMethods.Ftp.DownloadFile

        Dim reader As StreamReader

        reader = New StreamReader(request.GetResponse().GetResponseStream, System.Text.Encoding.UTF8)
        Dim str As String = reader.ReadToEnd

        If str <> "" Then
            Dim writer As StreamWriter = New StreamWriter(FicheroLocal, False, Encoding.UTF8)
            writer.Write(str)
            writer.Close()
        End If
        reader.Close()

    End Sub
    ''' <summary>
    ''' True only when nombre resolves to a path strictly inside the folder. With "C:\Envio\",
    ''' "p1.txt" gives C:\Envio\p1.txt and True, "..\x.txt" gives C:\x.txt and False, and ""
    ''' resolves to the folder itself and gives False.
    ''' </summary>
    Private Function NombreEnCarpeta(carpetaConBarra As String, nombre As String) As Boolean
        Dim baseFull As String
        Dim destino As String
        Try
            ' GetFullPath throws on invalid characters or formats, and those names give False.
            baseFull = Path.GetFullPath(carpetaConBarra)
            destino = Path.GetFullPath(carpetaConBarra & nombre)
        Catch ex As Exception
            Return False
        End Try
        ' The separator is appended so that a folder "C:\Envio" cannot match a sibling such as
        ' "C:\Envio2\a".
        If Not baseFull.EndsWith(Path.DirectorySeparatorChar.ToString()) Then baseFull &= Path.DirectorySeparatorChar
        ' The comparison ignores case, as Windows paths do.
        Return destino.Length > baseFull.Length AndAlso destino.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Deletes one order file from the server's Pedidos folder; any error is swallowed, so the file
    ''' simply stays there.
    ''' </summary>
    Sub _EliminarFicherosFTP(ByVal elFichero As String)
        Dim SERVER As String = NombreFtpZalterio
        Dim DirDowload As String = "downloadsDroid/" & Z_Droid.NumberReg & "/Pedidos/" & elFichero
        Dim request As FtpWebRequest =
      CType(FtpWebRequest.Create(SERVER & DirDowload), FtpWebRequest)
        request.Proxy = Nothing
        request.Credentials = New NetworkCredential(elUser, elPass)
        request.Method = WebRequestMethods.Ftp.DeleteFile

        Try
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Applies each configured company's change log (drenl<NN>) to the database built before in
    ''' FolderSend. True when at least one entry was applied.
    ''' </summary>
    Function X_EjecutaModif() As Boolean
        Dim INI As New cIniArray
        Dim Cambios As New NSNFileControL.NSFile
        Dim CarpetaEnvio As String = INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "FolderSend", "")

        X_EjecutaModif = False
        EmpTrs = Split(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Company", ""), ".")
        For Each Empresa In EmpTrs
            Dim BaseDatos As String = CarpetaEnvio & "\" & Z_Droid.NumberReg & "_" & Empresa
            ' A company is processed only when its code is numeric and above zero, its
            ' drenl<NN>.nsd log exists in Direc, and its database already exists in the send
            ' folder.
            If Val(Empresa) > 0 AndAlso Dir(Z_Droid.Direc & "\drenl" & Empresa & ".nsd", vbArchive) <> "" AndAlso Dir(BaseDatos, vbArchive) <> "" Then
                ' The shared cnSQL connection is opened here for each company and closed after its
                ' log; X_AddApunte writes through it and expects it open.
                cnSQL.ConnectionString = "Data Source=" & BaseDatos & ";Version=3;"
                cnSQL.Open()
                ' The log is opened by its path without the .nsd extension, which the existence
                ' test above includes.
                Cambios.OpenFile(Z_Droid.Direc & "\drenl" & Empresa, Z_Droid.Direc)
                Do While Not Cambios.Eof
                    Select Case LCase(Trim(Cambios.Fields("fichero")))
                        Case "ges10" : X_Addcli(Empresa, Trim(Cambios.Fields("codigo")))
                        Case "artic" : X_AddArtic(Empresa, Trim(Cambios.Fields("codigo")))
                        Case "apunt" : X_AddApunte(Empresa, Trim(Cambios.Fields("codigo")))
                        ' Entries for other files are skipped without counting as changes, so a
                        ' log holding only those makes the result False and nothing is uploaded.
                        Case Else
                            Cambios.MoveNext()
                            Continue Do
                    End Select
                    X_EjecutaModif = True
                    Cambios.MoveNext()
                Loop
                Cambios.CloseDB()
                cnSQL.Close()
            End If
        Next
    End Function

    ''' <summary>
    ''' Removes each configured company's change log, whose changes the databases on the server
    ''' now hold, so that the next run does not send them again.
    ''' </summary>
    Sub ModifSql()
        Dim INI As New cIniArray

        For Each Empresa In Split(INI.LeeINI(Z_Droid.Direc & "\LKdroid.ini", "Droid", "Company", ""), ".")
            Dim Registro As String = Z_Droid.Direc & "\drenl" & Empresa & ".nsd"
            ' Blank and non-numeric entries are skipped, and Kill deletes the log only when it
            ' exists.
            If Val(Empresa) > 0 AndAlso Dir(Registro, vbArchive) <> "" Then Kill(Registro)
        Next
    End Sub

    ''' <summary>
    ''' Fills EmpTolDroid with one entry per company code from 01 to 99 that appears in empresasAct
    ''' and has a total&lt;NN&gt;.gnt file: the two-digit code followed by the first 40 characters
    ''' of that file's first line, such as "03" plus the name.
    ''' </summary>
    Sub FoundEmp(CarpetaEmpresa As String, empresasAct As String)
        Dim PathEmp As String
        Dim fil As System.IO.StreamReader

        Dim Codigo As String

        Dim Y As Integer = 0

        Y = 1

        Do
            Codigo = Trim(Format(Y, "00"))
            ' InStr returns the match position, and any non-zero position counts as True, so the
            ' code only has to appear somewhere in the list text.
            If InStr(empresasAct, Codigo) Then
                PathEmp = CarpetaEmpresa & "\total" & Codigo & ".gnt"
                If Dir(PathEmp, vbArchive) <> "" Then

                    fil = New System.IO.StreamReader(PathEmp)
                    EmpTolDroid.Add(Trim(Format(Y, "00")) & Mid(fil.ReadLine, 1, 40))
                    fil.Close()

                End If
            End If
            Y = Y + 1
        Loop Until Y > 99

    End Sub


    ''' <summary>
    ''' Applies the change logs and, only when at least one entry was applied, makes sure the FTP
    ''' folder exists, uploads the databases and removes the logs. Orders are downloaded either way.
    ''' </summary>
    Sub R_SincroNiZar()

        Z_Droid.NumberReg = LeerRegistro("register")
        Z_Droid.NumberReg = Replace(Z_Droid.NumberReg, "-", "")

        If X_EjecutaModif() Then
            If Not TestDirectorioFTP() Then
                CreaDirectorioFTP()
            End If

            TraspasarFTP()
            ModifSql()

        End If

        Call _LeeListaFicherosFTP()

    End Sub

    ''' <summary>
    ''' Runs an automatic full transfer once the counted minutes exceed the configured period; ticks
    ''' where TestOkSinC is False are not counted.
    ''' </summary>
    Private Sub ClockTimer_Tick(sender As Object, e As EventArgs) Handles ClockTimer.Tick
        Dim RVal As Integer


        If Not TestOkSinC() Then Exit Sub

        _tickCount = _tickCount + 1

        ' A type starting with "h" means hours, so a Timer of "2" with type "Horas" gives RVal 120
        ' and the transfer runs on the 121st counted tick. Any other type is read as minutes, and
        ' a period of 0 disables the automatic run.
        Select Case LCase(Mid(TiposTiemposToSinc, 1, 1))
            Case "h"
                RVal = CInt(Val(TiemposToSinC) * 60)
            Case Else
                RVal = CInt(Val(TiemposToSinC))
        End Select


        If _tickCount > RVal And RVal > 0 Then
            ' The timer is stopped during the run so that DoEvents inside the transfer cannot
            ' deliver another Tick; TipoSincro 0 forces a full database rebuild.
            ClockTimer.Stop()
            TipoSincro = 0
            Call R_EjecutaTraspaso(True)
            _tickCount = 0
            ClockTimer.Start()
        End If

    End Sub

    ''' <summary>
    ''' Brings the hidden form back from the tray icon's menu.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Unlike the exit button, this always ends the process; only the startup setting passed to
    ''' IniciaWithWindows depends on automatic mode.
    ''' </summary>
    Private Sub SalirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SalirToolStripMenuItem.Click
        If Val(Z_Droid.ModuloEXE_operation) = 0 Then
            IniciaWithWindows(False)
        Else
            IniciaWithWindows(True)
        End If

        Me.Close()

        End

    End Sub
    ''' <summary>
    ''' Replaces one article's rows in the apunt_NN and aralm_NN tables of the open cnSQL database:
    ''' it deletes them, then inserts a row for every matching source record, so records removed at
    ''' the source disappear from the tablet database as well.
    ''' </summary>
    Sub X_AddApunte(NumEMp As String, CodArtic As String)
        Dim SQlstmnt As String


        ApunT.OpenFile(Z_Droid.Direc & "\" & "apunt" & NumEMp & ".nsd", Z_Droid.Direc)
        _stockFile.OpenFile(Z_Droid.Direc & "\" & "aralm" & NumEMp & ".nsd", Z_Droid.Direc)

        ' The shared file objects may keep a filter from an earlier call, so it is cleared before
        ' they are used.
        ApunT.Filter("")
        ApunT.MoveFirst()

        _stockFile.Filter("")
        _stockFile.MoveFirst()

        ' The table name is built from the company code, while the article code goes in as a
        ' parameter.
        SQlstmnt = "DELETE FROM  apunt_" & NumEMp & " WHERE codearticle= @codearticle"
        FLite = New SQLiteCommand(SQlstmnt, cnSQL)
        FLite.Parameters.AddWithValue("@codearticle", CodArtic)
        FLite.ExecuteNonQuery()
        FLite.Dispose()

        SQlstmnt = "DELETE FROM  aralm_" & NumEMp & " WHERE codearticle= @codearticle"
        FLite = New SQLiteCommand(SQlstmnt, cnSQL)
        FLite.Parameters.AddWithValue("@codearticle", CodArtic)
        FLite.ExecuteNonQuery()
        FLite.Dispose()

        ' The statement text comes from B_BlocApuntes, called once per record while ApunT is
        ' positioned on that record.
        ApunT.Filter("codigo  = " & CodArtic)
        ApunT.MoveFirst()

        Do While Not ApunT.Eof

            SQlstmnt = B_BlocApuntes(NumEMp)

            FLite = New SQLiteCommand(SQlstmnt, cnSQL)
            FLite.ExecuteNonQuery()
            FLite.Dispose()
            ApunT.MoveNext()

        Loop


        ' Stock rows are filtered on their own article-code field and reinserted in the same way
        ' through B_BlocArticulosAlmacenes.
        _stockFile.Filter("codigo del artículo = " & CodArtic)
        _stockFile.MoveFirst()

        Do While Not _stockFile.Eof
            SQlstmnt = B_BlocArticulosAlmacenes(NumEMp)
            FLite = New SQLiteCommand(SQlstmnt, cnSQL)
            FLite.ExecuteNonQuery()
            FLite.Dispose()
            _stockFile.MoveNext()

        Loop
        ApunT.CloseDB()
        _stockFile.CloseDB()

    End Sub
End Class
