' Loads the VAT rates valid today from a tab-separated file into the shared _vatTable and checks
' the INI settings for an enabled earlier fiscal-year folder, setting FolderYear and ActivYear. It
' also provides helpers for the synchronisation run: the orders-only button, a history cut-off
' date, server addresses with built-in defaults, and a per-record filter driven by the shared
' semicolon list FiltrostoSend. Most lookups build their paths from the shared Direc and Comun
' values. The form has no border, so dragging the background label moves the window.
Imports System.IO
Imports System.Reflection.Assembly
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Threading
Imports System.Net.Sockets

Partial Public Class PrinciPal
    Inherits System.Windows.Forms.Form


#Region "Variables Formulario"

#End Region

#Region "componentes formulario"


#End Region

#Region "SubIVA"
    ''' <summary>
    ''' Reads the whole file into memory first, closes it, then evaluates each line. A line only
    ''' updates the table when today falls inside its validity window.
    ''' </summary>
    Public Sub Carga_Datos_del_IVA() '23/10/2018
        Dim Direccion As String = Direc & "\IVADAT.CON"
        Dim Valores(0) As String

        Dim objReader As New System.IO.StreamReader(Direccion)
        Dim sLine As String = ""
        Dim arrText As New ArrayList()
        Dim Hoy As String

        ' Today is built as a two-digit year, month and day. The date checks below are plain
        ' string comparisons, so they only order correctly if CFECHAChange returns the same
        ' six-digit form.
        Hoy = Microsoft.VisualBasic.Right(DateTime.Now.Year, 2) & Format(DateTime.Now.Month, "00") & Format(DateTime.Now.Day, "00")

        Do
            sLine = objReader.ReadLine()
            If Not sLine Is Nothing Then
                arrText.Add(sLine)
            End If
        Loop Until sLine Is Nothing

        objReader.Close()
        For Each sLine In arrText
            ' Each line must have at least seven tab-separated columns, because indices 5 and 6
            ' are read without a check.
            Valores = Split(sLine, vbTab)

            'la 6 y la 7 son las fechas
            Dim Ffecha1 As String
            Dim Ffecha2 As String

            Ffecha1 = Valores(5)
            Ffecha2 = Valores(6)

            ' Any non-blank text passes this test. A blank start or end date falls back to today,
            ' which leaves that side of the window open.
            If Trim(Ffecha1) > " " Then
                Ffecha1 = CFECHAChange(Valores(5))
            Else
                Ffecha1 = Hoy
            End If
            If Trim(Ffecha2) > " " Then
                Ffecha2 = CFECHAChange(Valores(6))
            Else
                Ffecha2 = Hoy
            End If

            If Hoy >= Ffecha1 And Hoy <= Ffecha2 Then
                ' Column 0, read through Val, picks the row and column 3 fills slot 2. A later
                ' matching line with the same row overwrites an earlier one.
                _vatTable(Val(Valores(0)), 2) = Valores(3)
            End If
        Next
    End Sub
#End Region

#Region "Subs Contructores"


#Region "Buscar Ejercicio"

    ''' <summary>
    ''' Only runs when "Activar Ejercicios" is set. In that case "year1" holds "number|folder"; for
    ''' example "3|D:\old\" gives FolderYear(1) = "03" and FolderYear(2) = "D:\old\". ActivYear is
    ''' left unchanged when the keys are blank or the number is 0.
    ''' </summary>
    Sub BuscarEjercicioAnterior()


        Dim INI As New cIniArray
        Dim Ruta As String


        If Trim(INI.LeeINI(Direc + "\ges00net" & Comun & ".ini", "General", "Activar Ejercicios", "")) > " " Then
            If Trim(INI.LeeINI(Direc + "\ges00net" & Comun & ".ini", "General", "year1", "")) > " " Then

                Ruta = INI.LeeINI(Direc + "\ges00net" & Comun & ".ini", "General", "year1", "")
                FolderYear(1) = Format(Val(Mid(Ruta, 1, InStr(Ruta, "|") - 1)), "00")
                FolderYear(2) = Mid(Ruta, InStr(Ruta, "|") + 1)
                If Val(FolderYear(1)) > 0 Then  'verificar que el archivo del ejercicio está
                    ' The folder is joined directly to the file name, so it must end with a path
                    ' separator. The check here is for apunt03.nsd.
                    If Dir(FolderYear(2) & "apunt" + FolderYear(1) & ".nsd", vbArchive) <> "" Then
                        ActivYear = True
                    Else
                        ActivYear = False
                    End If
                End If

            End If
        End If

    End Sub

#End Region


#End Region

#Region "SubSincronizar"

    ''' <summary>
    ''' Turns off the clock timer so it cannot fire while the transfer runs. TipoSincro is set to 1
    ''' before R_EjecutaTraspaso(False) is called.
    ''' </summary>
    Private Sub Aceptar_SoloPedidos_Click(sender As Object, e As EventArgs) Handles Aceptar_SoloPedidos.Click

        ClockTimer.Enabled = False

        ImgProg.Visible = True
        ' Refresh paints the progress image at once, because the call that follows runs on the UI
        ' thread before the handler returns.
        ImgProg.Refresh()

        TipoSincro = 1

        Call R_EjecutaTraspaso(False)
        ImgProg.Visible = False
        ClockTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' "siempre" returns an empty string and "nunca" returns "-1". Any other value counts as a
    ''' number of months to go back; for "6", the result is the date six months before today as
    ''' two-digit day-month-year joined by hyphens. Text that is not numeric gives 0 months, which
    ''' means today.
    ''' </summary>
    Function _FechaLimiteHistorico(datolimite As String) As String 'viene en meses
        Dim datTmp As String

        Dim Meses As Double
        Dim lastMonth As Date
        Dim Ahora As Date
        Dim Strdat As String

        datTmp = Trim(LCase(datolimite))

        Select Case datTmp
            Case "siempre"
                Return ""
            Case "nunca"
                Return "-1"
        End Select

        Meses = -Val(datolimite)
        Ahora = DateTime.Now
        lastMonth = Ahora.AddMonths(Meses)
        Strdat = Format(lastMonth.Day, "00") & "-" & Format(lastMonth.Month, "00") & "-" & lastMonth.Year.ToString.Substring(2)

        _FechaLimiteHistorico = Strdat


    End Function

    ''' <summary>
    ''' Uses the configured server only when the flag key is a positive number and the server key is
    ''' not blank; otherwise it returns the built-in default.
    ''' </summary>
    Function Direccion_IP_Servidor() As String

        Dim Archinis As New cIniArray

        Dim FileConfig As String

        FileConfig = Direc + "\ges00net" & Comun & ".ini"

        If Val(Archinis.LeeINI(FileConfig, "conectividadzalterio", "ch_changeservidorzalterioimage", "")) > 0 Then
            Dim ch_changeservidorzalterio_tmp = Trim(Archinis.LeeINI(FileConfig, "conectividadzalterio", "ch_changeservidorzalterio", ""))

            If Trim(ch_changeservidorzalterio_tmp) > " " Then
                Return ch_changeservidorzalterio_tmp
            Else
                Return "203.0.113.10"
            End If

        Else
            Return "203.0.113.10"
        End If


    End Function


    ''' <summary>
    ''' Follows the same flag rule as Direccion_IP_Servidor, but reads the resource-server key
    ''' instead.
    ''' </summary>
    Function Direccion_FTP_Servidor() As String

        Dim Archinis As New cIniArray

        Dim FileConfig As String

        FileConfig = Direc + "\ges00net" & Comun & ".ini"

        Dim servidorrecursoszalterio As String = Trim(Archinis.LeeINI(FileConfig, "conectividadzalterio", "servidorrecursoszalterio", ""))

        If Val(Archinis.LeeINI(FileConfig, "conectividadzalterio", "ch_changeservidorzalterioimage", "")) > 0 Then
            If Trim(servidorrecursoszalterio) > " " Then
                Return servidorrecursoszalterio
            Else
                Return "ftp://files.example/"
            End If
        Else
            Return "ftp://files.example/"
        End If


    End Function

    ''' <summary>
    ''' FiltrostoSend holds groups of "file;field;from;to". The function returns False when there
    ''' are no filters or the file is not listed. Otherwise it returns True as soon as the record
    ''' fails any group that names this file.
    ''' </summary>
    Function FiltroLockToPass(tabla As NSNFileControL.NSFile, ficherofiltro As String) As Boolean
        Dim incre As Integer
        Dim ValorTmp As String



        If Trim(FiltrostoSend) < " " Then Return False


        ' InStr returns 0 when the text is not found, and that 0 compares equal to False.
        If InStr(LCase(FiltrostoSend), LCase(ficherofiltro) & ";", CompareMethod.Binary) = False Then Return False


        Dim datosEnLista() As String

        datosEnLista = Split(FiltrostoSend, ";")

        'list add

        Dim Nombres_De_Campos As New List(Of String)
        Dim Desde_datos_camp As New List(Of String)
        Dim Hasta_Datos_camp As New List(Of String)


        For incre = 0 To UBound(datosEnLista)

            ' A token passes this test if it ends with the file name, so "xclientes" also matches
            ' "clientes". The three tokens that follow are read without a bounds check.
            If InStr(LCase(datosEnLista(incre) & ";"), LCase(ficherofiltro) & ";", CompareMethod.Binary) > 0 Then

                Nombres_De_Campos.Add(datosEnLista(incre + 1))
                Desde_datos_camp.Add(datosEnLista(incre + 2))
                Hasta_Datos_camp.Add(datosEnLista(incre + 3))

            End If

        Next

        Dim QuitaSinAgregarFiltro As Boolean

        QuitaSinAgregarFiltro = True

        'esto para los filtros 2018

        For z = 0 To Nombres_De_Campos.Count - 1

            ' When both bounds are the same, the field must equal that value exactly after
            ' trimming and lower-casing.
            If Desde_datos_camp(z).ToString = Hasta_Datos_camp(z).ToString Then


                ValorTmp = LCase(tabla.Fields(Nombres_De_Campos(z).ToString))

                If Trim(ValorTmp) = Trim(LCase(Hasta_Datos_camp(z).ToString)) Then
                    QuitaSinAgregarFiltro = False
                Else
                    Return True

                End If

            End If


            If Desde_datos_camp(z) <> Hasta_Datos_camp(z) Then


                ValorTmp = LCase(tabla.Fields(Nombres_De_Campos(z).ToString))

                ' A range is checked by string order. For example, bounds "a" to "m" accept
                ' "garcia" but reject "zz".
                If Trim(ValorTmp) >= Trim(LCase(Desde_datos_camp(z).ToString)) And Trim(ValorTmp) <= Trim(LCase(Hasta_Datos_camp(z).ToString)) Then
                    QuitaSinAgregarFiltro = False
                Else
                    Return True
                End If

            End If

        Next

        ' This only stays True when no group was collected for the file.
        If QuitaSinAgregarFiltro = False Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Shifts each character code down by 10; for example, "K" (75) becomes "A" (65).
    ''' </summary>
    Function ClaveSinPass(ValorSinPass As String) As String

        Dim letraDes As Char
        Dim letra As String
        Dim letrasec As Integer
        Dim incre As Integer

        Dim VaoR As String = ""

        For incre = 0 To ValorSinPass.Length - 1
            letra = ValorSinPass.Substring(incre, 1)
            letraDes = Convert.ToChar(letra)
            letrasec = Convert.ToInt32(letraDes)
            letrasec = letrasec - 10
            VaoR &= Convert.ToChar(letrasec)
        Next

        Return VaoR

    End Function


#End Region

    Private Sub moverForm()
        'Permite mover el form principal
        ReleaseCapture()
        ' Releases the mouse capture and sends WM_SYSCOMMAND with the move-by-caption code. This
        ' lets the borderless form be dragged.
        SendMessage(Handle, &H112, &HF012, 0)

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Once this runs, pressing Enter clicks Aceptar.
        AcceptButton = Aceptar

    End Sub

    Private Sub LblFondo_MouseMove(sender As Object, e As MouseEventArgs) Handles LblFondo.MouseMove

        ' Only a drag with the left button moves the window.
        If e.Button = MouseButtons.Left Then
            moverForm() 'permite mover el form
        End If
    End Sub

#Region " Código generado por el Diseñador de Windows Forms "

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' The base Dispose runs in Finally, so it still happens if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar en el Diseñador de Windows Forms.  
    'No lo modifique en el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrinciPal))
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.Barra = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Aceptar = New System.Windows.Forms.Button()
        Me.Aceptar_SoloPedidos = New System.Windows.Forms.Button()
        Me.BotConfig = New System.Windows.Forms.Button()
        Me.BotSalir = New System.Windows.Forms.Button()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.components)
        Me.IconoReloj = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MenuIcoGral = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BarraS = New System.Windows.Forms.ProgressBar()
        Me.TimerInicio = New System.Windows.Forms.Timer(Me.components)
        Me.LblFondo = New System.Windows.Forms.Label()
        Me.ImgProg = New System.Windows.Forms.PictureBox()
        Me.MenuIcoGral.SuspendLayout()
        CType(Me.ImgProg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusLabel
        '
        Me.StatusLabel.BackColor = System.Drawing.Color.White
        Me.StatusLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.Gray
        Me.StatusLabel.Location = New System.Drawing.Point(24, 349)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(527, 19)
        Me.StatusLabel.TabIndex = 10
        '
        'Barra
        '
        Me.Barra.BackColor = System.Drawing.Color.White
        Me.Barra.ForeColor = System.Drawing.Color.Gainsboro
        Me.Barra.Location = New System.Drawing.Point(24, 371)
        Me.Barra.Name = "Barra"
        Me.Barra.Size = New System.Drawing.Size(527, 25)
        Me.Barra.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Barra.TabIndex = 11
        Me.Barra.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Silver
        Me.Label1.Location = New System.Drawing.Point(92, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 50)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Zalterio Lite"
        '
        'Aceptar
        '
        Me.Aceptar.BackColor = System.Drawing.Color.White
        Me.Aceptar.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Aceptar.FlatAppearance.BorderSize = 0
        Me.Aceptar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Aceptar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.Aceptar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Aceptar.Font = New System.Drawing.Font("Tahoma", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aceptar.ForeColor = System.Drawing.Color.Gray
        Me.Aceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Aceptar.Location = New System.Drawing.Point(193, 117)
        Me.Aceptar.Name = "Aceptar"
        Me.Aceptar.Size = New System.Drawing.Size(205, 68)
        Me.Aceptar.TabIndex = 5
        Me.Aceptar.Text = "Sincronizar"
        Me.Aceptar.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Aceptar.UseVisualStyleBackColor = False
        '
        'Aceptar_SoloPedidos
        '
        Me.Aceptar_SoloPedidos.BackColor = System.Drawing.Color.White
        Me.Aceptar_SoloPedidos.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Aceptar_SoloPedidos.FlatAppearance.BorderSize = 0
        Me.Aceptar_SoloPedidos.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Aceptar_SoloPedidos.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.Aceptar_SoloPedidos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Aceptar_SoloPedidos.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aceptar_SoloPedidos.ForeColor = System.Drawing.Color.Gray
        Me.Aceptar_SoloPedidos.Location = New System.Drawing.Point(410, 130)
        Me.Aceptar_SoloPedidos.Name = "Aceptar_SoloPedidos"
        Me.Aceptar_SoloPedidos.Size = New System.Drawing.Size(141, 45)
        Me.Aceptar_SoloPedidos.TabIndex = 6
        Me.Aceptar_SoloPedidos.Text = "Pedidos"
        Me.Aceptar_SoloPedidos.UseVisualStyleBackColor = False
        '
        'BotConfig
        '
        Me.BotConfig.BackColor = System.Drawing.Color.White
        Me.BotConfig.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BotConfig.FlatAppearance.BorderSize = 0
        Me.BotConfig.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.BotConfig.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.BotConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotConfig.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BotConfig.ForeColor = System.Drawing.Color.Black
        Me.BotConfig.Image = CType(resources.GetObject("BotConfig.Image"), System.Drawing.Image)
        Me.BotConfig.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BotConfig.Location = New System.Drawing.Point(489, 12)
        Me.BotConfig.Name = "BotConfig"
        Me.BotConfig.Size = New System.Drawing.Size(62, 61)
        Me.BotConfig.TabIndex = 15
        Me.BotConfig.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BotConfig.UseVisualStyleBackColor = False
        '
        'BotSalir
        '
        Me.BotSalir.BackColor = System.Drawing.Color.White
        Me.BotSalir.FlatAppearance.BorderColor = System.Drawing.Color.WhiteSmoke
        Me.BotSalir.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.BotSalir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotSalir.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BotSalir.ForeColor = System.Drawing.Color.RoyalBlue
        Me.BotSalir.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotSalir.Location = New System.Drawing.Point(24, 429)
        Me.BotSalir.Name = "BotSalir"
        Me.BotSalir.Size = New System.Drawing.Size(527, 28)
        Me.BotSalir.TabIndex = 17
        Me.BotSalir.Text = "Salir"
        Me.BotSalir.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotSalir.UseVisualStyleBackColor = False
        '
        'IconoReloj
        '
        Me.IconoReloj.ContextMenuStrip = Me.MenuIcoGral
        Me.IconoReloj.Icon = CType(resources.GetObject("IconoReloj.Icon"), System.Drawing.Icon)
        Me.IconoReloj.Text = "Zalterio Tablet Droid"
        Me.IconoReloj.Visible = True
        '
        'MenuIcoGral
        '
        Me.MenuIcoGral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator1, Me.SalirToolStripMenuItem})
        Me.MenuIcoGral.Name = "MenuIconoPEqueño"
        Me.MenuIcoGral.Size = New System.Drawing.Size(97, 54)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = CType(resources.GetObject("ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(96, 22)
        Me.ToolStripMenuItem1.Text = "Ver"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(93, 6)
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Image = CType(resources.GetObject("SalirToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(96, 22)
        Me.SalirToolStripMenuItem.Text = "Salir"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.ForeColor = System.Drawing.Color.Silver
        Me.Label3.Location = New System.Drawing.Point(98, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(453, 45)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "La sincronización traspasa toda la información necesaria para que el tablet pueda " &
    "trabajar. Se recomienda esta opción la primera vez que activa el módulo de pedid" &
    "os Droid."
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.MediumBlue
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(24, 23)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 72)
        Me.Button1.TabIndex = 21
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'BarraS
        '
        Me.BarraS.BackColor = System.Drawing.Color.RoyalBlue
        Me.BarraS.ForeColor = System.Drawing.Color.DimGray
        Me.BarraS.Location = New System.Drawing.Point(24, 400)
        Me.BarraS.Name = "BarraS"
        Me.BarraS.Size = New System.Drawing.Size(527, 23)
        Me.BarraS.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.BarraS.TabIndex = 23
        Me.BarraS.Visible = False
        '
        'TimerInicio
        '
        Me.TimerInicio.Enabled = True
        Me.TimerInicio.Interval = 1000
        '
        'LblFondo
        '
        Me.LblFondo.BackColor = System.Drawing.Color.White
        Me.LblFondo.Location = New System.Drawing.Point(-13, 0)
        Me.LblFondo.Name = "LblFondo"
        Me.LblFondo.Size = New System.Drawing.Size(575, 478)
        Me.LblFondo.TabIndex = 24
        '
        'ImgProg
        '
        Me.ImgProg.BackColor = System.Drawing.Color.White
        Me.ImgProg.Image = CType(resources.GetObject("ImgProg.Image"), System.Drawing.Image)
        Me.ImgProg.Location = New System.Drawing.Point(210, 191)
        Me.ImgProg.Name = "ImgProg"
        Me.ImgProg.Size = New System.Drawing.Size(159, 155)
        Me.ImgProg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgProg.TabIndex = 18
        Me.ImgProg.TabStop = False
        Me.ImgProg.Visible = False
        '
        'PrinciPal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(563, 478)
        Me.Controls.Add(Me.ImgProg)
        Me.Controls.Add(Me.BarraS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BotSalir)
        Me.Controls.Add(Me.BotConfig)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Barra)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.Aceptar)
        Me.Controls.Add(Me.Aceptar_SoloPedidos)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LblFondo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "PrinciPal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Empresa"
        Me.MenuIcoGral.ResumeLayout(False)
        CType(Me.ImgProg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
