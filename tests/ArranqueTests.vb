''' <summary>The main window's load reads the company's settings.</summary>
Public Class ArranqueTests

    <Fact>
    Public Sub LaCargaLeeLosAjustesYArrancaElReloj()
        ' Timer=5 with TypeTimer=Minutos still gives a 60000 ms interval, one minute. The clock
        ' ticks once a minute and counts the ticks, as RelojYSalidaTests shows.
        Dim carpeta = NuevaEmpresa("Automatic=1", "Timer=5", "TypeTimer=Minutos", "PvPToSend=01.03.", "DatosTraspasos=01", "FiltrosEspeciales=artic;familia;a;m")
        Using ventana = Abre()
            Assert.Equal(carpeta, Z_Droid.direcDroid)
            Assert.Equal("1", Z_Droid.ModuloEXE_operation)
            Assert.True(ventana.ClockTimer.Enabled)
            Assert.Equal(60000, ventana.ClockTimer.Interval)
            Assert.Equal("01.03.", Campo(ventana, "PvpToSend"))
            Assert.Equal("01", Campo(ventana, "ModulosToSend"))
            Assert.Equal("artic;familia;a;m", Campo(ventana, "FiltrostoSend"))
            ' The window's company entry runs the code "01" and the first line of total01.gnt
            ' together with no separator, unlike the settings dialog's list.
            Assert.Equal("01EMPRESA DE EJEMPLO S.L.", CType(Campo(ventana, "EmpTolDroid"), Collection)(1))
            Assert.Equal(FtpUrl, Campo(ventana, "NombreFtpZalterio"))
            ' The company's file is closed once read: nothing holds it.
            ventana.FoundEmp(carpeta, ".01")
            ' Opening with FileShare.None throws while any other handle to total01.gnt is open, so
            ' getting past this line shows FoundEmp let the file go.
            File.Open(Path.Combine(carpeta, "total01.gnt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        End Using
    End Sub

    <Fact>
    Public Sub SinLKdroidNoCargaNadaNiArrancaElReloj()
        ' Without LKdroid.ini the folder setting stays empty and the clock is never enabled.
        File.Delete(Path.Combine(NuevaEmpresa(), "LKdroid.ini"))
        Using ventana = Abre()
            Assert.Equal("", Z_Droid.direcDroid)
            Assert.False(ventana.ClockTimer.Enabled)
        End Using
    End Sub

End Class
