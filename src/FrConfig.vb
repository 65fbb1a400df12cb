' A settings dialog that loads and saves the "Droid" section of LKdroid.ini. On load,
' Configuracion_General fills the fixed lists, restores each control from the ini found through
' the shared Direc folder, and calls FoundEmp to rebuild and reselect the company list. Accepting
' runs R_SaveConfig, which writes the controls back under ClFolderEmp.Text. If at least one
' company is selected, it also copies the table files through R_CopiaTablayDatDrEnl. Values use
' compact encodings that the load code parses back: day digits, dot-terminated price codes,
' dot-prefixed company codes, and "|||" for line breaks.
Imports System.IO
Imports System.Threading

Public Class FrConfig

    ''' <summary>
    ''' Probes total01.gnt to total99.gnt in the company folder and lists each one found as its
    ''' two-digit code, two spaces, and the first 40 characters of its first line, e.g. "07  " plus
    ''' that text. The two-digit prefix is the key the save and load code use. If no file is found,
    ''' the list stays empty and the send folder is left alone.
    ''' </summary>
    Sub FoundEmp()
        Dim Cont As String = ""
        Dim RutaFichero As String = ""
        Dim Recorde As String = ""
        Dim IContador As Integer = 0
        Dim Encontrada As Boolean = False

        ListEmP.Items.Clear()

        For IContador = 1 To 99
            Cont = Trim(Format(IContador, "00"))
            RutaFichero = ClFolderEmp.Text & "\" & "total" & Cont & ".gnt"
            If Dir(RutaFichero, FileAttribute.Archive) <> "" Then
                Dim sr As StreamReader
                sr = New StreamReader(RutaFichero)
                Recorde = Mid(sr.ReadLine, 1, 40)
                sr.Close()
                ListEmP.Items.Add(Cont & "  " & Trim(Recorde))
                Encontrada = True
            End If
        Next
        If Encontrada Then
            ' True when the trimmed send folder is empty, so a default subfolder is filled in only
            ' when nothing was set.
            If Trim(ClFolder.Text) < " " Then
                ClFolder.Text = ClFolderEmp.Text & "\" & "ldroid"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Serialises every control into LKdroid.ini inside the folder currently typed in ClFolderEmp,
    ''' which can differ from the folder the dialog loaded from.
    ''' </summary>
    Sub R_SaveConfig()

        Dim ModIni As New cIniArray
        Dim ClEmpresas As String = ""
        Dim Cldias As String = ""
        Dim ClPvPa As String = ""
        Dim ClPvPHist As String = ""
        Dim ClDatosATraspasar As String
        Dim CadFiltros As String

        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "FolderSend", ClFolder.Text)
        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "Automatic", Ch_Auto.CheckState)

        ' Each checked day box adds its digit, so boxes 1, 3 and 8 give "138"; loading checks each
        ' digit with InStr.
        If Ch_dia1.CheckState = CheckState.Checked Then Cldias = Cldias & "1"
        If Ch_Dia2.CheckState = CheckState.Checked Then Cldias = Cldias & "2"
        If Ch_Dia3.CheckState = CheckState.Checked Then Cldias = Cldias & "3"
        If Ch_Dia4.CheckState = CheckState.Checked Then Cldias = Cldias & "4"
        If Ch_Dia5.CheckState = CheckState.Checked Then Cldias = Cldias & "5"
        If Ch_Dia6.CheckState = CheckState.Checked Then Cldias = Cldias & "6"
        If Ch_Dia7.CheckState = CheckState.Checked Then Cldias = Cldias & "7"
        If Ch_Dia8.CheckState = CheckState.Checked Then Cldias = Cldias & "8"
        ClPvPa = ""

        ' Keeps the last two characters of each checked item plus a dot, so "PVP 03" and "PVP 10"
        ' give "03.10.".
        For IContador = 0 To List_PvP.CheckedItems.Count - 1
            ClPvPa = ClPvPa & List_PvP.CheckedItems.Item(IContador).ToString.Substring((Len(List_PvP.CheckedItems.Item(IContador).ToString)) - 2) & "."
        Next
        ' Only the first checked history option is stored; if none is checked, the first item
        ' ("Siempre") is saved instead.
        For Icont = 0 To List_Historicos.Items.Count - 1
            If List_Historicos.GetItemChecked(Icont) Then
                ClPvPHist = List_Historicos.Items(Icont).ToString
                Exit For
            End If
        Next
        If Trim(ClPvPHist) = Nothing Then
            ClPvPHist = List_Historicos.Items.Item(0)
        End If
        ' Errors in the writes up to On Error GoTo 0 are skipped, so a failed key does not stop
        ' the rest.
        On Error Resume Next

        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "AutoDayWeek", Cldias)

        ' Lists with no selection keep whatever value the ini already had.
        If LTiempos.SelectedIndex >= 0 Then
            ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "Timer", LTiempos.SelectedItem.ToString)
        End If
        If LTipoTiempos.SelectedIndex >= 0 Then
            ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "TypeTimer", LTipoTiempos.SelectedItem.ToString)
        End If
        If LDHora.SelectedIndex >= 0 Then
            ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "TimeBegin", LDHora.SelectedItem.ToString)
        End If
        If LHhora.SelectedIndex >= 0 Then
            ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "TimeEnd", LHhora.SelectedItem.ToString)
        End If

        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "PvPToSend", ClPvPa)
        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "MovingHistory", ClPvPHist)

        On Error GoTo 0

        ' Stores the indices of the checked data items as digits, so both items checked give "01".
        For IContador = 0 To ListDatosATraspasar.Items.Count - 1
            If ListDatosATraspasar.GetItemChecked(IContador) Then ClDatosATraspasar = ClDatosATraspasar + Trim(IContador)
        Next
        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "DatosTraspasos", ClDatosATraspasar)

        CadFiltros = ClFiltrosEspeciales.Text
        ' Line breaks become "|||" so the multi-line filter text fits in one ini value; loading
        ' reverses this.
        CadFiltros = Replace(CadFiltros, vbNewLine, "|||")
        ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "FiltrosEspeciales", CadFiltros)

        ' Direc must be set before R_CopiaTablayDatDrEnl runs, because that routine copies into
        ' it.
        direcDroid = ClFolderEmp.Text
        Direc = ClFolderEmp.Text

        ' Each selected company adds a dot and its two-digit code, e.g. ".01.05"; loading matches
        ' on ".NN".
        For Each item In ListEmP.SelectedItems
            ClEmpresas = ClEmpresas & "." & Mid(item.ToString, 1, 2)
        Next

        ' With no company selected, Company and Folder Company are not written and no tables are
        ' copied, although the keys above are already saved.
        If Trim(ClEmpresas) = "" Then
            MsgBox("No puede configurar este proceso sin seleccionar una empresa con la que hará los traspasos a Zalterio Droid", MsgBoxStyle.Information)
        Else
            ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "Company", ClEmpresas)
            ModIni.GrabaINI(ClFolderEmp.Text & "\LKdroid.ini", "Droid", "Folder Company", ClFolderEmp.Text)
            ModuloEXE_operation = "0"
            R_CopiaTablayDatDrEnl()
        End If
    End Sub

    ''' <summary>
    ''' Copies list.dat and drenl.nsa from the "tables" folder under the working directory into
    ''' Direc. Each file is copied only if Direc exists and that source file is present.
    ''' </summary>
    Sub R_CopiaTablayDatDrEnl()
        Dim DirTableS As String
        DirTableS = Directory.GetCurrentDirectory() & "\" & "tables"

        If Dir(Direc, FileAttribute.Directory) <> "" Then

            If Dir(DirTableS & "\list.dat", FileAttribute.Archive) <> "" Then FileCopy(DirTableS & "\list.dat", Direc & "\list.dat")
            If Dir(DirTableS & "\drenl.nsa", FileAttribute.Archive) <> "" Then FileCopy(DirTableS & "\drenl.nsa", Direc & "\drenl.nsa")
        End If
    End Sub
    ''' <summary>
    ''' Fills LTiempos with 01 to 59 and both hour lists with "00:00 Horas" to "23:00 Horas"
    ''' (Contador - 1 for 1 to 24). Only LTiempos is cleared first.
    ''' </summary>
    Sub ConfiguraListas()
        Dim Contador As Integer
        LTiempos.Items.Clear()

        For Contador = 1 To 59
            LTiempos.Items.Add(Format(Contador, "00"))

            If Contador < 25 Then
                LDHora.Items.Add(Format(Contador - 1, "00") & ":00 Horas")
                LHhora.Items.Add(Format(Contador - 1, "00") & ":00 Horas")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills the lists and shows what LKdroid.ini in the located company folder holds.
    ''' </summary>
    Sub Configuracion_General()
        Dim INI As New cIniArray
        ' Reads from the folder held in Direc, not from ClFolderEmp, whose text is itself taken
        ' from this file.
        Dim Fichero As String = Direc & "\LKdroid.ini"

        ConfiguraListas()
        ' Items "PVP 01" to "PVP 10" end in the two-digit codes used by PvPToSend.
        For Contador = 1 To 10
            List_PvP.Items.Add("PVP " & Format(Contador, "00"))
        Next
        List_Historicos.Items.AddRange(New Object() {"Siempre", "Nunca", "1 Meses", "3 Meses", "6 Meses", "12 Meses"})
        ListDatosATraspasar.Items.AddRange(New Object() {"Cobros pendientes", "Facturas"})

        ClFolderEmp.Text = INI.LeeINI(Fichero, "Droid", "Folder Company", "")
        ClFolder.Text = INI.LeeINI(Fichero, "Droid", "FolderSend", "")
        ' The saved value is the integer CheckState, so only 1 (Checked) ticks the box.
        Ch_Auto.Checked = Val(INI.LeeINI(Fichero, "Droid", "Automatic", "")) = 1

        Dim Dias As String = INI.LeeINI(Fichero, "Droid", "AutoDayWeek", "")
        Dim CasillasDias = New CheckBox() {Ch_dia1, Ch_Dia2, Ch_Dia3, Ch_Dia4, Ch_Dia5, Ch_Dia6, Ch_Dia7, Ch_Dia8}
        For Contador = 0 To 7
            ' Box n is ticked when digit n appears anywhere in AutoDayWeek.
            CasillasDias(Contador).Checked = InStr(Dias, Trim(Contador + 1)) > 0
        Next

        ' IndexOf gives -1 for a missing or unknown value, which leaves the list without a
        ' selection.
        LTiempos.SelectedIndex = LTiempos.Items.IndexOf(INI.LeeINI(Fichero, "Droid", "Timer", ""))
        LTipoTiempos.SelectedIndex = LTipoTiempos.Items.IndexOf(INI.LeeINI(Fichero, "Droid", "TypeTimer", ""))
        LDHora.SelectedIndex = LDHora.Items.IndexOf(INI.LeeINI(Fichero, "Droid", "TimeBegin", ""))
        LHhora.SelectedIndex = LHhora.Items.IndexOf(INI.LeeINI(Fichero, "Droid", "TimeEnd", ""))

        Dim Precios As String = INI.LeeINI(Fichero, "Droid", "PvPToSend", "")
        For Contador = 0 To List_PvP.Items.Count - 1
            ' Matches the code plus its dot, so "03." in "03.10." ticks "PVP 03".
            List_PvP.SetItemChecked(Contador, InStr(Precios, Microsoft.VisualBasic.Right(List_PvP.Items(Contador).ToString, 2) & ".") > 0)
        Next
        Dim Historico As String = INI.LeeINI(Fichero, "Droid", "MovingHistory", "")
        For Contador = 0 To List_Historicos.Items.Count - 1
            List_Historicos.SetItemChecked(Contador, List_Historicos.Items(Contador).ToString = Historico)
        Next
        Dim Datos As String = INI.LeeINI(Fichero, "Droid", "DatosTraspasos", "")
        For Contador = 0 To ListDatosATraspasar.Items.Count - 1
            ' Item i is ticked when its index digit appears in DatosTraspasos.
            ListDatosATraspasar.SetItemChecked(Contador, InStr(Datos, Trim(Contador)) > 0)
        Next
        ClFiltrosEspeciales.Text = Replace(INI.LeeINI(Fichero, "Droid", "FiltrosEspeciales", ""), "|||", vbNewLine)

        ' The company list is rebuilt only when a folder is set. Entries are then selected by
        ' ".NN", so ".01.05" selects the items starting with 01 and 05.
        If Trim(ClFolderEmp.Text) > " " Then FoundEmp()
        Dim Empresas As String = INI.LeeINI(Fichero, "Droid", "Company", "")
        For Contador = 0 To ListEmP.Items.Count - 1
            ListEmP.SetSelected(Contador, InStr(Empresas, "." & Mid(ListEmP.Items(Contador).ToString, 1, 2)) > 0)
        Next
    End Sub

    ''' <summary>
    ''' The day frame is shown only while automatic mode is checked.
    ''' </summary>
    Private Sub Ch_Auto_CheckedChanged(sender As Object, e As EventArgs) Handles Ch_Auto.CheckedChanged
        If Ch_Auto.CheckState = CheckState.Checked Then
            FrDias.Visible = True
        Else
            FrDias.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Picking a company folder immediately rescans it for company files.
    ''' </summary>
    Private Sub botFoldEmp_Click(sender As Object, e As EventArgs) Handles botFoldEmp.Click
        Dim dialogo As New FolderBrowserDialog
        If dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub
        ClFolderEmp.Text = dialogo.SelectedPath
        Call FoundEmp()
    End Sub
    Private Sub FrConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Configuracion_General()
    End Sub
    ''' <summary>
    ''' Escape closes the dialog without saving.
    ''' </summary>
    Private Sub FrConfig_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Escape)
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Pressing Enter in the folder box rescans the typed path.
    ''' </summary>
    Private Sub ClFolderEmp_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ClFolderEmp.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then FoundEmp()
    End Sub

    Private Sub Ch_WEb_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim dialogo As New FolderBrowserDialog
        If dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub
        ClFolder.Text = dialogo.SelectedPath
    End Sub

    ''' <summary>
    ''' The form closes after saving even when the missing-company message was shown.
    ''' </summary>
    Private Sub Aceptar_Click_1(sender As Object, e As EventArgs) Handles Aceptar.Click
        R_SaveConfig()
        Me.Close()
    End Sub

    Private Sub CanCelar_Click(sender As Object, e As EventArgs) Handles CanCelar.Click
        Me.Close()
    End Sub

    Private Sub List_PvP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles List_PvP.SelectedIndexChanged

    End Sub

    Private Sub ClFolderEmp_Enter(sender As Object, e As EventArgs) Handles ClFolderEmp.Enter

    End Sub
End Class
