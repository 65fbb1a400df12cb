Imports System.Data.SQLite
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

' The tests share the program's module state (Z_Droid) and the current directory: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh copy of the sample company with its settings, the real FTP server on this machine,
''' and access to the main window's private members.
''' </summary>
Module Ayuda
    ''' <summary>
    ''' The number that names the database and the server folder, e.g. ldroid/123456_01. It matches
    ''' the register value NuevaEmpresa writes, 123-456, with the dash dropped.
    ''' </summary>
    Public Const Numero As String = "123456"
    ''' <summary>
    ''' The folder the FTP server serves. ArrancaFtp sets it and FtpUrl once per test run, and every
    ''' company made afterwards shares them.
    ''' </summary>
    Public FtpRaiz As String
    Public FtpUrl As String
    Private _ftp As Process

    ''' <summary>Copies stubs/company to a new folder, writes its LKdroid.ini (defaults, then
    ''' "Key=Value" ajustes), points it at the FTP server and makes it the current directory.</summary>
    Public Function NuevaEmpresa(ParamArray ajustes As String()) As String
        ' Only the first call starts the server, so every test in the run talks to the same one.
        ArrancaFtp()
        Dim carpeta = Path.Combine(Path.GetTempPath(), "empresa_" & Guid.NewGuid().ToString("N"))
        Dim muestra = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test binaries' folder to the first one that holds stubs/company. Above
        ' the root, Parent is Nothing, so a missing sample ends in a NullReferenceException.
        Do Until Directory.Exists(Path.Combine(muestra.FullName, "stubs", "company"))
            muestra = muestra.Parent
        Loop
        Directory.CreateDirectory(carpeta)
        For Each fichero In Directory.GetFiles(Path.Combine(muestra.FullName, "stubs", "company"))
            File.Copy(fichero, Path.Combine(carpeta, Path.GetFileName(fichero)))
        Next
        ' The sample settings name a fixed port. They are rewritten to the port this run's server
        ' really listens on.
        Reemplaza(carpeta, "ges00net01.ini", "ftp://127.0.0.1:2121/", FtpUrl)

        ' The defaults go in first, so an ajuste with the same key replaces its value. A key given
        ' twice keeps the last value. Only the first "=" splits, so "FiltrosEspeciales=a=b" gives
        ' the value "a=b".
        Dim claves As New Dictionary(Of String, String) From {
            {"Folder Company", carpeta}, {"Company", ".01"}, {"FolderSend", Path.Combine(carpeta, "ldroid")}, {"MovingHistory", "Siempre"}}
        For Each ajuste In ajustes
            claves(ajuste.Split("="c)(0)) = ajuste.Substring(ajuste.IndexOf("="c) + 1)
        Next
        ' One [Droid] section holding every key, written in the dictionary's order.
        File.WriteAllLines(Path.Combine(carpeta, "LKdroid.ini"), {"[Droid]"}.Concat(claves.Select(Function(c) c.Key & "=" & c.Value)))

        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\NSN\Contanet_Gestion\Settings", "register", "123-456")
        ' Empties the server's downloadsDroid folder, so nothing an earlier test uploaded can
        ' satisfy this test's assertions.
        Directory.Delete(Path.Combine(FtpRaiz, "downloadsDroid"), True)
        Directory.CreateDirectory(Path.Combine(FtpRaiz, "downloadsDroid"))
        ' The company folder becomes the current directory, which is where LocalizaEMpresa looks
        ' once Direc is empty. The next line makes it empty.
        Directory.SetCurrentDirectory(carpeta)
        Z_Droid.Direc = ""
        Return carpeta
    End Function

    ''' <summary>Company 02: a copy of company 01 whose first article has another name.</summary>
    Public Sub AgregaEmpresa02(carpeta As String)
        ' Each file with "01." in its name gets a copy with "02." in its place, e.g. artic01.nsd
        ' to artic02.nsd and total01.gnt to total02.gnt.
        For Each fichero In Directory.GetFiles(carpeta, "*01.*")
            File.Copy(fichero, Path.Combine(carpeta, Path.GetFileName(fichero).Replace("01.", "02.")))
        Next
        Reemplaza(carpeta, "artic02.nsd", "Tornillo 5mm", "Tuerca de la 02")
    End Sub

    Public Sub Reemplaza(carpeta As String, fichero As String, antes As String, despues As String)
        Dim ruta = Path.Combine(carpeta, fichero)
        File.WriteAllText(ruta, File.ReadAllText(ruta).Replace(antes, despues))
    End Sub

    Public Function BaseDatos(carpeta As String, empresa As String) As String
        ' For example, BaseDatos(carpeta, "01") gives carpeta/ldroid/123456_01.
        Return Path.Combine(carpeta, "ldroid", Numero & "_" & empresa)
    End Function

    Public Function EnServidor(ParamArray partes As String()) As String
        ' For example, EnServidor("Pedidos", "p.txt") gives
        ' FtpRaiz/downloadsDroid/123456/Pedidos/p.txt.
        Return Path.Combine({FtpRaiz, "downloadsDroid", Numero}.Concat(partes).ToArray())
    End Function

    ''' <summary>An order left by the tablet in the server's Pedidos folder.</summary>
    Public Function PonPedido(nombre As String) As String
        Directory.CreateDirectory(EnServidor("Pedidos"))
        ' Each order's text holds its name, so a test can tell which order was downloaded by
        ' comparing the returned text.
        File.WriteAllText(EnServidor("Pedidos", nombre), "pedido " & nombre)
        Return "pedido " & nombre
    End Function

    ''' <summary>Each row of the query, its columns joined by "|".</summary>
    Public Function Filas(baseDatos As String, sql As String) As List(Of String)
        Dim resultado As New List(Of String)
        Using conexion As New SQLiteConnection("Data Source=" & baseDatos)
            conexion.Open()
            Using lector = New SQLiteCommand(sql, conexion).ExecuteReader()
                Do While lector.Read()
                    ' Values are turned to text with the invariant culture, so numbers read the
                    ' same on any machine. A NULL column gives "".
                    resultado.Add(String.Join("|", Enumerable.Range(0, lector.FieldCount).Select(Function(i) Convert.ToString(lector.GetValue(i), CultureInfo.InvariantCulture))))
                Loop
            End Using
        End Using
        Return resultado
    End Function

    Public Function Abre() As PrinciPal
        Dim ventana As New PrinciPal
        ' Show raises the form's Load, so the window has read its settings before the caller looks
        ' at it.
        ventana.Show()
        Return ventana
    End Function

    Public Function Campo(objeto As Object, nombre As String) As Object
        ' A name that doesn't match a private instance field makes GetField return Nothing, and
        ' the call then throws NullReferenceException.
        Return objeto.GetType().GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objeto)
    End Function

    Public Sub PonCampo(objeto As Object, nombre As String, valor As Object)
        objeto.GetType().GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(objeto, valor)
    End Sub

    Public Sub Llama(objeto As Object, nombre As String)
        ' Runs a private event handler as if its event had fired, with the window as sender. The
        ' handler must take exactly (sender, EventArgs), or Invoke throws.
        objeto.GetType().GetMethod(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objeto, {objeto, EventArgs.Empty})
    End Sub

    Private Sub ArrancaFtp()
        If _ftp IsNot Nothing Then Return
        FtpRaiz = Path.Combine(Path.GetTempPath(), "ftp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(FtpRaiz, "downloadsDroid"))
        ' Listening on port 0 lets the system choose a free port. The port is freed at once so the
        ' server can take it.
        Dim libre As New TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim puerto = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        FtpUrl = "ftp://127.0.0.1:" & puerto & "/"
        ' Python's pyftpdlib serves FtpRaiz on loopback with writing allowed (-w) for one user. It
        ' needs python3 at this path.
        Dim inicio As New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & puerto & " -w -d " & FtpRaiz & " -u sync_tablet_user -P <PASSWORD>") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        _ftp = Process.Start(inicio)
        ' Output is drained asynchronously, so the server never stalls on a full redirected pipe.
        _ftp.BeginOutputReadLine()
        _ftp.BeginErrorReadLine()
        ' The server is killed when the test domain unloads or the process exits, so it does not
        ' outlive the run.
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() _ftp.Kill()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() _ftp.Kill()
        ' Up to 100 tries, 100 ms apart, for about ten seconds in all. A refused connect throws
        ' SocketException and the loop waits. The first connection that succeeds returns.
        For intento = 1 To 100
            Try
                Using cliente As New TcpClient("127.0.0.1", puerto)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' Reached only when all 100 tries were refused.
        Throw New InvalidOperationException("The FTP server did not start")
    End Sub
End Module
