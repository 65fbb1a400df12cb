' Sets up the main window, runs a synchronization transfer when the user asks for one, and builds
' an SQLite export file laid out the way an Android database expects. The Load handler hands setup
' to Configuracion_General, and the Aceptar button runs R_EjecutaTraspaso synchronously with
' TipoSincro reset to 0. CrearBaseDD and CrearTablasDD share Z_Droid.Path and must run in that
' order: the first leaves an empty database file at that path, and the second fills it with the
' schema. A failed delete is reported through Z_Droid.TheEnd = -1 instead of an exception, and the
' table names depend on the shared ComunSQL suffix.
Imports System.IO
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PrinciPal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Aceptar_Click sets this to 0 immediately before calling R_EjecutaTraspaso, so every manual
    ''' run starts with that value.
    ''' </summary>
    Dim TipoSincro As Integer
    Dim ActivYear As Boolean
    Dim EmpTrs() As String
    Dim IBegin As Boolean

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents Barra As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Aceptar As System.Windows.Forms.Button
    Friend WithEvents Aceptar_SoloPedidos As System.Windows.Forms.Button
    Friend WithEvents BotConfig As System.Windows.Forms.Button
    Friend WithEvents BotSalir As System.Windows.Forms.Button
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
    Friend WithEvents IconoReloj As System.Windows.Forms.NotifyIcon
    Friend WithEvents MenuIcoGral As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BarraS As System.Windows.Forms.ProgressBar
    Friend WithEvents TimerInicio As System.Windows.Forms.Timer
    Friend WithEvents LblFondo As System.Windows.Forms.Label
    Friend WithEvents ImgProg As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Runs the whole transfer inside the click handler. ClockTimer is switched off for the run and
    ''' switched back on afterwards, and the progress image and button text show the wait state only
    ''' while the call is in progress.
    ''' </summary>
    Sub Aceptar_Click(sender As Object, e As EventArgs) Handles Aceptar.Click
        ClockTimer.Enabled = False
        ImgProg.Visible = True
        Aceptar.Text = "Espere..."
        ' Repaints the picture box immediately, so the image is visible before the blocking call
        ' below instead of after the handler finishes.
        ImgProg.Refresh()
        TipoSincro = 0  'Empezar a sincronizar desde el principio
        ' Nothing here catches an exception. If this call throws, the lines below are skipped, so
        ' the timer stays off, the image stays visible and the button keeps the "Espere..." text.
        R_EjecutaTraspaso(False)
        ImgProg.Visible = False
        Aceptar.Text = "Sincronizar"
        ClockTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Both fields are WithEvents, so assigning Nothing also detaches the handlers wired to them.
    ''' The objects are released only as field references and are not disposed here.
    ''' </summary>
    Private Sub PrinciPal_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MenuIcoGral = Nothing
        IconoReloj = Nothing
    End Sub


    Private Sub Principal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            ' Chr(Keys.Escape) is character 27. The End statement stops the process at once, so
            ' Finally blocks and Dispose calls do not run.
            Case Chr(Keys.Escape)
                End
        End Select
    End Sub

    ''' <summary>
    ''' All start-up configuration is left to Configuracion_General, and the form does nothing else
    ''' on load.
    ''' </summary>
    Private Sub Principal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Configuracion_General()


    End Sub

    ''' <summary>
    ''' Ensures Z_Droid.Path ends up as a new, empty SQLite file. Any existing file is deleted
    ''' first, and opening a connection then creates the file again. CrearTablasDD depends on this,
    ''' because its CREATE TABLE statements fail on a file that already holds those tables.
    ''' </summary>
    Public Sub CrearBaseDD()
        Dim NewQLite As New SQLite.SQLiteConnection


        ' Dir returns an empty string when no file matches, so the delete is attempted only when
        ' something already exists at the path.
        If Not Dir(Z_Droid.Path, vbArchive) = "" Then
            ' Clears any earlier error number, so the check below reacts only to a failure from
            ' Kill.
            Err.Number = 0
            ' This handler stays active for the rest of the Sub once it is reached. When a file
            ' existed, errors from the Open call below are skipped too, while on a first run with
            ' no file they still propagate.
            On Error Resume Next
            Kill(Z_Droid.Path)
            If Err.Number <> 0 Then
                ' The message is only shown when BeginTraspaso is False; otherwise the failure is
                ' silent and callers must read Z_Droid.TheEnd.
                If BeginTraspaso = False Then
                    MsgBox("No se puede ejecutar la aplicación de envio. Detenida en procedimiento de eliminación exportación", MsgBoxStyle.Critical)
                End If
                ' The failure signal for callers: -1 in TheEnd, with no exception and no database
                ' created.
                Z_Droid.TheEnd = -1
                Exit Sub
            End If
        End If
        NewQLite.ConnectionString = "Data Source=" + Z_Droid.Path + ";Version=3;"
        ' Opening a connection to a path that no longer exists creates a new empty SQLite file
        ' there. That file is the only lasting result of this method.
        NewQLite.Open()




        ' Closing right after opening is enough, since only the file itself is needed here.
        NewQLite.Close()


    End Sub
    Public Sub CrearTablasDD()
        Dim NewQLite As New SQLite.SQLiteConnection
        Dim Elcomando As SQLite.SQLiteCommand
        Dim Tabla As String, SQLere As String

        ' Uses the same path as CrearBaseDD, so both must run with the same Z_Droid.Path.
        NewQLite.ConnectionString = "Data Source=" + Z_Droid.Path + ";Version=3;"
        ' None of the statements below use IF NOT EXISTS. Running this twice on the same file
        ' fails at the first table, and the tables after it are not created.
        NewQLite.Open()
        '===========================================================================================
        Tabla = "android_metadata"
        ' Android reads the locale from android_metadata when it opens a database, so this table
        ' is created before the data tables.
        SQLere = "CREATE TABLE " + Tabla + "(locale TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()

        '--------------------------------------------------------------------------------------
        Tabla = "factu_" + ComunSQL
        ' Each data table name is a fixed prefix plus ComunSQL; a suffix "01" would give factu_01.
        ' Every "_id INTEGER PRIMARY KEY" column is SQLite's rowid alias, so inserts that leave it
        ' null receive the next integer automatically.
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, cuenta TEXT, nombre TEXT, fecha TEXT, concepto TEXT, tipo TEXT, importe NUMERIC);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()

        '--------------------------------------------------------------------------------------
        Tabla = "ppagv_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, cuenta TEXT, nombre TEXT, fecha TEXT, tipo TEXT, documento TEXT, agente TEXT, importe NUMERIC);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()

        ' vendedor is stored as NUMERIC even though the agente columns in other tables are TEXT,
        ' so values are compared under different affinities.
        Tabla = "agent_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, vendedor NUMERIC, nombre TEXT, control TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '--------------------------------------------------------------------------------------
        Tabla = "companies"
        ' The only data table without the ComunSQL suffix, so one companies table serves every
        ' suffix. Its _id key sits mid-list, which SQLite allows.
        SQLere = "CREATE TABLE " + Tabla + "(numAgentes NUMERIC, mail TEXT, www TEXT, contacto TEXT, mvo TEXT, fax TEXT, tlf TEXT, ap TEXT, cp TEXT, pais TEXT, provincia TEXT, poblacion TEXT, direccion TEXT, nif TEXT, _id INTEGER PRIMARY KEY, codigo TEXT, nombre TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '---------------------------------------------------------------------------------------
        Tabla = "articles_" + ComunSQL
        ' The statement continues onto the next line with "_"; the two string parts join into one
        ' CREATE TABLE statement.
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codigo TEXT, cbarras TEXT, cbarrasbulto TEXT, descripcion TEXT, refprov TEXT, familia TEXT, subfamilia TEXT, marca TEXT, aiem TEXT, bloqueo TEXT, " _
                           + "ivaigicventa NUMERIC, ivaigiccompra NUMERIC, motivo TEXT, observaciones TEXT, udsbulto NUMERIC, lotes TEXT, series TEXT );"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Tabla = "clients_" + ComunSQL
        ' agente, fpago and tipopvp are NUMERIC here, while arpvp and the offer tables store
        ' tipopvp differently (NUMERIC and TEXT), so joins across them depend on SQLite type
        ' affinity.
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, agente NUMERIC, fpago NUMERIC, tipopvp NUMERIC, dtoespecial NUMERIC, dtolineal NUMERIC, codigo TEXT, nombre TEXT, rsocial TEXT, NIFCIF TEXT, cbarras TEXT, direccion TEXT, poblacion TEXT, provincia TEXT, tlf TEXT, email TEXT, contactar TEXT, banco TEXT, cp TEXT, pais TEXT, movil TEXT, bloqueado NUMERIC );"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Tabla = "formaspago_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codefp TEXT, desfp TEXT );"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '---------------------------------------------------------------------------------------------------------------
        Tabla = "arpvp_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, descuento NUMERIC, pvp NUMERIC, tipopvp NUMERIC, codearticle TEXT );"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '---------------------------------------------------------------------------------------------------------------
        Tabla = "aralm_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codearticle TEXT, almacen NUMERIC, existencias NUMERIC );"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '---------------------------------------------------------------------------------------------------------------
        Tabla = "apunt_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, fecha TEXT, tipo TEXT, documento TEXT, almacen NUMERIC, codearticle TEXT, uds NUMERIC, precio NUMERIC, descuento NUMERIC, ivaigic NUMERIC, codcliente TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '----------------------------------------------------------------------------------------------------------
        Tabla = "ofertascli_" + ComunSQL
        ' ofertascli carries a date range (desdefecha/hastafecha), while ofertasart has
        ' paraeldescuento in that position instead. The two offer tables are otherwise laid out
        ' alike.
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codigocliente TEXT, tipooferta TEXT, codigomarca TEXT, codigofamilia TEXT, codigosubfamilia TEXT, codigoarticulo TEXT, precio NUMERIC, descuento NUMERIC, desdefecha TEXT, hastafecha TEXT, tipopvp TEXT, beneficio NUMERIC);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '---------------------------------------------------------------------------------------------------------------
        Tabla = "ventascli_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codigocliente TEXT, mes TEXT, year TEXT, importe NUMERIC);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '----------------------------------------------------------------------------------------------------------
        Tabla = "ofertasart_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codigocliente TEXT, tipooferta TEXT, codigomarca TEXT, codigofamilia TEXT, codigosubfamilia TEXT, codigoarticulo TEXT, precio NUMERIC, descuento NUMERIC, paraeldescuento NUMERIC, tipopvp TEXT, beneficio NUMERIC);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '-------------------------------------------------------------------------------------------------------------
        Tabla = "familia_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codefamilia TEXT, desfamilia TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '-------------------------------------------------------------------------------------------------------------
        Tabla = "subfamilia_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codefamilia TEXT, codesubfamilia TEXT, dessubfamilia TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '--------------------------------------------------------------------------------------------------------------
        Tabla = "barras_" + ComunSQL
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, codebarras TEXT, typecode TEXT, codearticulo TEXT);"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '--------------------------------------------------------------------------------------------------------------
        Tabla = "usuarios_" + ComunSQL
        ' Every permission and assignment column is TEXT, including the agent and warehouse fields
        ' that are NUMERIC in other tables.
        SQLere = "CREATE TABLE " + Tabla + "(_id INTEGER PRIMARY KEY, usuario TEXT, clave TEXT, nombre TEXT, activpedido TEXT, activcobro TEXT, activreparto TEXT, activinventario TEXT, agentepedido TEXT, agentecobro TEXT, agentereparto TEXT, almaceninventario TEXT, activconfiguracion TEXT, userpedidoadd TEXT, usercobroadd TEXT, userrepartoadd TEXT, alminventarioadd TEXT );"
        Elcomando = New SQLite.SQLiteCommand(SQLere, NewQLite)
        Elcomando.ExecuteNonQuery()
        Elcomando.Dispose()
        '---------------------------------------------------------------------------------------------------------------

        NewQLite.Close()

    End Sub

End Class
