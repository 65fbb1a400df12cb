Imports System.Globalization

''' <summary>The full sync and the orders-only sync, through the real FTP server.</summary>
Public Class SincronizacionTests

    ''' <summary>
    ''' Runs the full sync for two companies that share one folder, then checks each company's
    ''' database, its copy on the server, the separation of their articles, and where the order ends
    ''' up.
    ''' </summary>
    <Fact>
    Public Sub SincronizaDosEmpresasSubeSusBasesYDescargaLosPedidos()
        Dim carpeta = NuevaEmpresa("Company=.01.02")
        AgregaEmpresa02(carpeta)
        Dim pedido = PonPedido("pedido_1.txt")
        Using ventana = Abre()
            ventana.R_EjecutaTraspaso(True)
            Assert.StartsWith("¡¡¡Proceso finalizado!!!", ventana.StatusLabel.Text)
        End Using
        For Each empresa In {"01", "02"}
            Dim bd = BaseDatos(carpeta, empresa)
            Assert.Equal({empresa}, Filas(bd, "SELECT codigo FROM companies"))
            For Each tabla In {"articles", "clients", "arpvp", "aralm", "apunt", "formaspago", "barras", "usuarios"}
                Assert.NotEmpty(Filas(bd, "SELECT * FROM " & tabla & "_" & empresa))
            Next
            ' Compares the local database byte for byte with the file on the server named from
            ' Numero and the company code, so the uploaded file must be the finished one.
            Assert.Equal(File.ReadAllBytes(bd), File.ReadAllBytes(EnServidor(Numero & "_" & empresa)))
        Next
        ' The article with this description must appear only in company 02's table, so rows from
        ' one company do not leak into the other's.
        Assert.Contains("Tuerca de la 02", Filas(BaseDatos(carpeta, "02"), "SELECT descripcion FROM articles_02"))
        Assert.DoesNotContain("Tuerca de la 02", Filas(BaseDatos(carpeta, "01"), "SELECT descripcion FROM articles_01"))
        Assert.Equal(pedido, File.ReadAllText(Path.Combine(carpeta, "ldroid", "pedido_1.txt")))
        ' The order is gone from the server's Pedidos folder after the run, so downloading moves
        ' it rather than copies it.
        Assert.False(File.Exists(EnServidor("Pedidos", "pedido_1.txt")))
    End Sub

    <Fact>
    Public Sub LosAjustesEligenLasFilasQueSeEnvian()
        ' Four settings narrow the rows that are sent, and each assertion after the run checks one
        ' of them.
        Dim carpeta = NuevaEmpresa("FiltrosEspeciales=artic;familia;a;m", "PvPToSend=01.03.", "DatosTraspasos=01", "MovingHistory=3 Meses")
        ' The sales F-100 a month ago and F-001 five months ago; R-001, a month ago, is of type Q.
        Dim movimientos = File.ReadAllLines(Path.Combine(carpeta, "apunt01.nsd")).Select(Function(l) l.Split(ControlChars.Tab)).ToList()
        For Each fila In movimientos.Skip(1)
            ' Column 9 holds the document and column 10 its date. F-001 goes five months back and
            ' every other row one month back. The invariant culture keeps the dd/MM/yy slashes the
            ' same on any machine.
            fila(10) = Now.AddMonths(If(fila(9) = "F-001", -5, -1)).ToString("dd/MM/yy", CultureInfo.InvariantCulture)
        Next
        File.WriteAllLines(Path.Combine(carpeta, "apunt01.nsd"), movimientos.Select(Function(f) String.Join(ControlChars.Tab, f)))
        Using ventana = Abre()
            ventana.R_EjecutaTraspaso(True)
        End Using
        Dim bd = BaseDatos(carpeta, "01")
        ' A002 is blocked and the filter leaves A003 (familia pinturas) out, with their barcodes.
        Assert.Equal({"A001|21"}, Filas(bd, "SELECT codigo, ivaigicventa FROM articles_01"))
        ' The query sorts the barcodes, so the result does not depend on insertion order.
        Assert.Equal({"8400000000011", "8400000000028", "8400000000035"}, Filas(bd, "SELECT codebarras FROM barras_01 ORDER BY codebarras"))
        ' The price types here are 1, 1 and 3, while the run without PvPToSend in the next test
        ' sends 1, 1, 2 and 3.
        Assert.Equal({"1", "1", "3"}, Filas(bd, "SELECT tipopvp FROM arpvp_01 ORDER BY tipopvp"))
        Assert.Equal({"F-100"}, Filas(bd, "SELECT documento FROM apunt_01"))
        Assert.Single(Filas(bd, "SELECT * FROM ppagv_01"))
        Assert.Single(Filas(bd, "SELECT * FROM factu_01"))
        Assert.Equal({"ANA|abc1"}, Filas(bd, "SELECT usuario, clave FROM usuarios_01"))
    End Sub

    <Fact>
    Public Sub SinAjustesNoSeEnvianCobrosFacturasNiMovimientos()
        ' Only MovingHistory is set, to Nunca, so the tables below show what is sent without the
        ' other settings.
        Dim carpeta = NuevaEmpresa("MovingHistory=Nunca")
        Using ventana = Abre()
            ventana.R_EjecutaTraspaso(True)
        End Using
        Dim bd = BaseDatos(carpeta, "01")
        Assert.Equal({"1", "1", "2", "3"}, Filas(bd, "SELECT tipopvp FROM arpvp_01 ORDER BY tipopvp"))
        Assert.Empty(Filas(bd, "SELECT * FROM apunt_01"))
        Assert.Empty(Filas(bd, "SELECT * FROM ppagv_01"))
        Assert.Empty(Filas(bd, "SELECT * FROM factu_01"))
        ' The server had no folder for this register: it is made, with Pedidos and Pagos.
        Assert.True(Directory.Exists(EnServidor("Pedidos")) And Directory.Exists(EnServidor("Pagos")))
    End Sub

    <Fact>
    Public Sub SoloPedidosDescargaLosPedidosSinConstruirBases()
        Dim carpeta = NuevaEmpresa()
        Dim pedido = PonPedido("pedido_2.txt")
        File.WriteAllText(EnServidor("Pedidos", "pedido_vacio.txt"), "")
        Using ventana = Abre()
            ' TipoSincro set to 1 selects the orders-only run.
            PonCampo(ventana, "TipoSincro", 1)
            ventana.R_EjecutaTraspaso(True)
        End Using
        ' Only pedido_2.txt reaches the local folder, so the empty order is not downloaded.
        Assert.Equal({"pedido_2.txt"}, Directory.GetFiles(Path.Combine(carpeta, "ldroid")).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal(pedido, File.ReadAllText(Path.Combine(carpeta, "ldroid", "pedido_2.txt")))
        ' An order that arrives empty stays on the server for the next run.
        Assert.False(File.Exists(EnServidor("Pedidos", "pedido_2.txt")))
        Assert.True(File.Exists(EnServidor("Pedidos", "pedido_vacio.txt")))
        ' No database file for company 01 appears on the server, so this run builds and uploads
        ' none.
        Assert.False(File.Exists(EnServidor(Numero & "_01")))
    End Sub

End Class
