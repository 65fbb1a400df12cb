Imports Microsoft.Win32

''' <summary>The clock's automatic sync, the tray and Salir.</summary>
Public Class RelojYSalidaTests

    ''' <summary>
    ''' Calls the tick handler directly, so a test needs no real waiting.
    ''' </summary>
    Private Shared Sub Tic(ventana As PrinciPal, veces As Integer)
        For vez = 1 To veces
            Llama(ventana, "ClockTimer_Tick")
        Next
    End Sub

    <Fact>
    Public Sub ElRelojSincronizaAlPasarLosMinutosFijados()
        ' AutoDayWeek=8 with hours 00:00 to 23:59 keeps every tick inside the allowed days and
        ' hours, whenever the test runs.
        Dim carpeta = NuevaEmpresa("AutoDayWeek=8", "Timer=2", "TypeTimer=Minutos", "TimeBegin=00:00", "TimeEnd=23:59")
        Using ventana = Abre()
            ' The Pedidos button leaves TipoSincro at 1; the clock must still run the full sync.
            PonCampo(ventana, "TipoSincro", 1)
            ' With Timer=2 the first two ticks only count.
            Tic(ventana, 2)
            Assert.False(File.Exists(BaseDatos(carpeta, "01")))
            ' The third tick finds the count past 2 and runs the sync. The count returns to 0 and
            ' the clock stays on.
            Tic(ventana, 1)
            Assert.True(File.Exists(BaseDatos(carpeta, "01")))
            Assert.Equal(0, Campo(ventana, "_tickCount"))
            Assert.True(ventana.ClockTimer.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ElRelojCuentaHorasYNoCuentaFueraDeDiasNiHoras()
        Dim carpeta = NuevaEmpresa("AutoDayWeek=8", "Timer=1", "TypeTimer=Horas", "TimeBegin=00:00", "TimeEnd=23:59")
        Using ventana = Abre()
            ' Horas counts sixty ticks an hour: 60 ticks are not enough for Timer=1, and the 61st
            ' runs the sync.
            Tic(ventana, 60)
            Assert.False(File.Exists(BaseDatos(carpeta, "01")))
            Tic(ventana, 1)
            Assert.True(File.Exists(BaseDatos(carpeta, "01")))
        End Using

        carpeta = NuevaEmpresa("AutoDayWeek=8", "Timer=0", "TimeBegin=00:00", "TimeEnd=23:59")
        Using ventana = Abre()
            ' Timer=0 keeps counting ticks but never runs a sync.
            Tic(ventana, 5)
            Assert.Equal(5, Campo(ventana, "_tickCount"))
            Assert.False(File.Exists(BaseDatos(carpeta, "01")))
        End Using

        ' An empty day list and an unreadable start hour stop the counting altogether: the count
        ' stays 0.
        NuevaEmpresa("AutoDayWeek=", "Timer=1", "TimeBegin=Z")
        Using ventana = Abre()
            Tic(ventana, 3)
            Assert.Equal(0, Campo(ventana, "_tickCount"))
        End Using
    End Sub

    <Fact>
    Public Sub ElRelojSoloCuentaEnLosDiasYEnLasHorasFijados()
        NuevaEmpresa()
        Dim zona = Environment.GetEnvironmentVariable("TZ")
        Try
            ' A time zone where it is now five in the morning, an hour of one digit.
            Dim desfase = 5 - Date.UtcNow.Hour
            If desfase < -12 Then desfase += 24
            ' Etc/GMT zones carry the opposite sign, so UTC+9 is written Etc/GMT-9.
            Environment.SetEnvironmentVariable("TZ", "Etc/GMT" & If(desfase > 0, "-", "+") & Math.Abs(desfase))
            ' Clears the cached zone so that Now follows the new TZ.
            TimeZoneInfo.ClearCachedData()
            Using ventana = Abre()
                PonCampo(ventana, "DiasToSinC", "8")
                ' Hours are stored as "HH:MM " with a trailing space, the six characters the
                ' window keeps from the dialog's text.
                PonCampo(ventana, "DHoraToSinc", "04:00 ")
                PonCampo(ventana, "HHoraToSinC", "06:00 ")
                Assert.True(ventana.TestOkSinC())
                ' Sunday is day 7 in the settings.
                PonCampo(ventana, "DiasToSinC", CStr(If(Today.DayOfWeek = DayOfWeek.Sunday, 7, Today.DayOfWeek)))
                Assert.True(ventana.TestOkSinC())
                ' An allowed day outside the hours.
                PonCampo(ventana, "HHoraToSinC", "04:30 ")
                Assert.False(ventana.TestOkSinC())
            End Using
        Finally
            ' Restores the zone even when an assertion failed, so later tests see the machine's
            ' own time.
            Environment.SetEnvironmentVariable("TZ", zona)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    <Fact>
    Public Sub SalirEsconderEnLaBandejaYVolverAVer()
        NuevaEmpresa("Automatic=1")
        Dim inicio = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
        ' The program names the entry after its own product; inside the test host that is the program's assembly.
        Dim producto = GetType(PrinciPal).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyProductAttribute), False).Cast(Of Reflection.AssemblyProductAttribute)().Single().Product
        Try
            Using ventana = Abre()
                ' With Automatic=1, Salir hides the window instead of closing it and adds the
                ' executable to the current user's Run key under the product name.
                ventana.BotSalir.PerformClick()
                Assert.False(ventana.Visible)
                Assert.Equal(Application.ExecutablePath, Registry.CurrentUser.OpenSubKey(inicio).GetValue(producto))

                ' The tray menu item brings the window back.
                ventana.ToolStripMenuItem1.PerformClick()
                Assert.True(ventana.Visible)

                ' The start timer hides the window and switches itself off.
                Llama(ventana, "TimerInicio_Tick")
                Assert.False(ventana.Visible)
                Assert.False(ventana.TimerInicio.Enabled)

                ventana.Visible = True
                ' Button1 makes Aceptar the form's AcceptButton.
                ventana.Button1.PerformClick()
                Assert.Same(ventana.Aceptar, ventana.AcceptButton)
            End Using
        Finally
            ' Removes the Run entry even after a failure. ?. skips a missing key, and False
            ' ignores a missing value.
            Registry.CurrentUser.OpenSubKey(inicio, True)?.DeleteValue(producto, False)
        End Try
    End Sub

End Class
