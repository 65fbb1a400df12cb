''' <summary>The settings dialog saves what the main window then reads.</summary>
Public Class ConfiguracionTests

    <Fact>
    Public Sub LoGuardadoSeVuelveAMostrarYLoLeeLaVentanaPrincipal()
        Dim carpeta = NuevaEmpresa()
        ' Without LKdroid.ini the dialog starts empty, so everything checked after reopening comes
        ' from this save.
        File.Delete(Path.Combine(carpeta, "LKdroid.ini"))
        ' Adds company 02 with the same name, so the list holds two entries and index 1 is company
        ' 02.
        File.Copy(Path.Combine(carpeta, "total01.gnt"), Path.Combine(carpeta, "total02.gnt"))
        Dim filtros = "artic;familia;a;m" & vbNewLine & "artic;marca;acme;acme"
        Using dialogo As New FrConfig
            dialogo.Show()
            dialogo.ClFolderEmp.Text = carpeta
            dialogo.FoundEmp()
            ' Selects company 02, the second entry.
            dialogo.ListEmP.SetSelected(1, True)
            dialogo.ClFolder.Text = Path.Combine(carpeta, "envio")
            dialogo.Ch_Auto.Checked = True
            dialogo.Ch_dia1.Checked = True
            dialogo.Ch_Dia3.Checked = True
            dialogo.LTiempos.SelectedItem = "05"
            dialogo.LTipoTiempos.SelectedItem = "Horas"
            dialogo.LDHora.SelectedItem = "08:00 Horas"
            dialogo.LHhora.SelectedItem = "20:00 Horas"
            dialogo.List_PvP.SetItemChecked(0, True)
            dialogo.List_PvP.SetItemChecked(2, True)
            dialogo.List_Historicos.SetItemChecked(1, True)
            dialogo.ListDatosATraspasar.SetItemChecked(1, True)
            dialogo.ClFiltrosEspeciales.Text = filtros
            ' Saves the settings. The second dialog and the main window both read back what this
            ' call writes.
            dialogo.R_SaveConfig()
        End Using

        Using dialogo As New FrConfig
            dialogo.Show()
            Assert.Equal(carpeta, dialogo.ClFolderEmp.Text)
            ' The dialog lists each company as its code, two spaces, then the name.
            Assert.Equal({"02  EMPRESA DE EJEMPLO S.L."}, dialogo.ListEmP.SelectedItems.Cast(Of String)())
            Assert.Equal(Path.Combine(carpeta, "envio"), dialogo.ClFolder.Text)
            Assert.True(dialogo.Ch_Auto.Checked)
            ' Only the first and third day boxes were ticked, and only they come back ticked.
            Assert.Equal({True, False, True, False, False, False, False, False},
                         {dialogo.Ch_dia1, dialogo.Ch_Dia2, dialogo.Ch_Dia3, dialogo.Ch_Dia4, dialogo.Ch_Dia5, dialogo.Ch_Dia6, dialogo.Ch_Dia7, dialogo.Ch_Dia8}.Select(Function(c) c.Checked))
            Assert.Equal({"05", "Horas", "08:00 Horas", "20:00 Horas"}, {dialogo.LTiempos, dialogo.LTipoTiempos, dialogo.LDHora, dialogo.LHhora}.Select(Function(l) l.Text))
            Assert.Equal({"PVP 01", "PVP 03"}, dialogo.List_PvP.CheckedItems.Cast(Of String)())
            Assert.Equal({"Nunca"}, dialogo.List_Historicos.CheckedItems.Cast(Of String)())
            Assert.Equal({"Facturas"}, dialogo.ListDatosATraspasar.CheckedItems.Cast(Of String)())
            Assert.Equal(filtros, dialogo.ClFiltrosEspeciales.Text)
        End Using

        Using ventana = Abre()
            Assert.Equal(carpeta, Z_Droid.direcDroid)
            Assert.Equal("02EMPRESA DE EJEMPLO S.L.", CType(Campo(ventana, "EmpTolDroid"), Collection)(1))
            Assert.Equal("1", Z_Droid.ModuloEXE_operation)
            ' The window keeps the saved settings in its own form. Days 1 and 3 become "13". Each
            ' hour keeps its first six characters ("08:00 "). PVP 01 and 03 become "01.03.". The
            ' historicos choice "Nunca" becomes "-1". Facturas becomes "1".
            Assert.Equal({"13", "05", "Horas", "08:00 ", "20:00 ", "01.03.", "-1", "1"},
                         {"DiasToSinC", "TiemposToSinC", "TiposTiemposToSinc", "DHoraToSinc", "HHoraToSinC", "PvpToSend", "fechahistoricoparatraspasar", "ModulosToSend"}.Select(Function(n) Campo(ventana, n)))
        End Using
    End Sub

    <Fact>
    Public Sub ListaLasEmpresasDeUnaCarpetaYCopiaLasTablas()
        Dim carpeta = NuevaEmpresa()
        File.Copy(Path.Combine(carpeta, "total01.gnt"), Path.Combine(carpeta, "total03.gnt"))
        Using dialogo As New FrConfig
            dialogo.ClFolderEmp.Text = carpeta
            dialogo.FoundEmp()
            ' Every total<NN>.gnt in the folder is listed in code order, here 01 and 03. The
            ' missing 02 is skipped.
            Assert.Equal({"01  EMPRESA DE EJEMPLO S.L.", "03  EMPRESA DE EJEMPLO S.L."}, dialogo.ListEmP.Items.Cast(Of String)())
            ' FileShare.None fails while the dialog still holds total03.gnt open.
            File.Open(Path.Combine(carpeta, "total03.gnt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
            ' FoundEmp set the send folder to the company's ldroid. A send folder already filled
            ' in is left alone by a later FoundEmp, as the next lines check.
            Assert.Equal(carpeta & "\ldroid", dialogo.ClFolder.Text)
            dialogo.ClFolder.Text = "/otra"
            dialogo.FoundEmp()
            Assert.Equal("/otra", dialogo.ClFolder.Text)

            ' The tables come from the program's folder (the current directory) into the company's.
            Dim programa = Path.Combine(carpeta, "programa")
            Directory.CreateDirectory(Path.Combine(programa, "tables"))
            File.WriteAllText(Path.Combine(programa, "tables", "list.dat"), "lista")
            ' The program's folder is the current directory, so it moves to programa. Direc names
            ' the company folder that receives the tables.
            Directory.SetCurrentDirectory(programa)
            Z_Droid.Direc = carpeta
            dialogo.R_CopiaTablayDatDrEnl()
            ' list.dat from the program's tables folder lands at the top of the company folder.
            Assert.Equal("lista", File.ReadAllText(Path.Combine(carpeta, "list.dat")))
            ' With no drenl.nsa among the program's tables, none appears in the company folder.
            Assert.False(File.Exists(Path.Combine(carpeta, "drenl.nsa")))
        End Using
    End Sub

    <Fact>
    Public Sub CancelarCierraSinGuardar()
        Dim carpeta = NuevaEmpresa()
        ' The settings file is removed so the end of the test can show that Cancelar wrote none.
        File.Delete(Path.Combine(carpeta, "LKdroid.ini"))
        Using dialogo As New FrConfig
            dialogo.Show()
            dialogo.ClFolderEmp.Text = carpeta
            dialogo.CanCelar.PerformClick()
            Assert.False(dialogo.Visible)
        End Using
        Assert.False(File.Exists(Path.Combine(carpeta, "LKdroid.ini")))
    End Sub

End Class
