''' <summary>The incremental sync: the ERP's change log applied to the database built before.</summary>
Public Class IncrementalTests

    <Fact>
    Public Sub AplicaLosCambiosSubeLaBaseYBorraElRegistro()
        Dim carpeta = NuevaEmpresa()
        Using ventana = Abre()
            ' A full sync builds the database first, so the incremental run below has something to
            ' update.
            ventana.R_EjecutaTraspaso(True)
            ' The full sync holds every change: its log is gone.
            Assert.False(File.Exists(Path.Combine(carpeta, "drenl01.nsd")))

            ' Changes in the company's tables: a client renamed, A001's first price raised to
            ' 1,60, and a copy of the first entry line under document F-200.
            Reemplaza(carpeta, "ges1001.nsd", "Bar Central", "Bar Nuevo")
            Reemplaza(carpeta, "arpvp01.nsd", "1,50", "1,60")
            Dim apuntes = File.ReadAllLines(Path.Combine(carpeta, "apunt01.nsd"))
            File.AppendAllLines(Path.Combine(carpeta, "apunt01.nsd"), {apuntes(1).Replace("F-100", "F-200")})
            ' The change log has a header line, then one line per change with the table and the
            ' record's code.
            File.WriteAllLines(Path.Combine(carpeta, "drenl01.nsd"), {"fichero" & vbTab & "codigo", "ges10" & vbTab & "C001", "artic" & vbTab & "A001", "apunt" & vbTab & "A001"})
            ' With the uploaded copy gone, its presence afterwards shows the incremental run
            ' uploaded the database again.
            File.Delete(EnServidor(Numero & "_01"))
            Dim pedido = PonPedido("pedido_3.txt")

            ventana.R_SincroNiZar()

            Assert.Equal(pedido, File.ReadAllText(Path.Combine(carpeta, "ldroid", "pedido_3.txt")))
        End Using
        Dim bd = BaseDatos(carpeta, "01")
        Assert.Equal({"C001|Bar Nuevo", "C002|Tienda Sol"}, Filas(bd, "SELECT codigo, nombre FROM clients_01 ORDER BY codigo"))
        Assert.Equal({"A001", "A003"}, Filas(bd, "SELECT codigo FROM articles_01 ORDER BY codigo"))
        ' Only A001's first price changed. Its other prices keep their earlier values.
        Assert.Equal({"1|1,60", "2|1,40", "3|1,30"}, Filas(bd, "SELECT tipopvp, CAST(pvp AS TEXT) FROM arpvp_01 WHERE codearticle = 'A001' ORDER BY tipopvp"))
        Assert.Equal({"F-001", "F-100", "F-200", "R-001"}, Filas(bd, "SELECT documento FROM apunt_01 ORDER BY documento"))
        Assert.Equal({"A001|0|7", "A001|1|100"}, Filas(bd, "SELECT codearticle, almacen, existencias FROM aralm_01 WHERE codearticle = 'A001' ORDER BY almacen"))
        ' The server holds a byte-for-byte copy of the updated local database.
        Assert.Equal(File.ReadAllBytes(bd), File.ReadAllBytes(EnServidor(Numero & "_01")))
        ' The change log is deleted once applied, so it is not applied a second time.
        Assert.False(File.Exists(Path.Combine(carpeta, "drenl01.nsd")))
    End Sub

    <Fact>
    Public Sub SinRegistroOSinBaseNoSeAplicaNadaPeroSeDescarganPedidos()
        Dim carpeta = NuevaEmpresa()
        Dim pedido = PonPedido("pedido_4.txt")
        Directory.CreateDirectory(Path.Combine(carpeta, "ldroid"))
        Using ventana = Abre()
            ' False while the database file does not exist yet.
            Assert.False(ventana.X_EjecutaModif())
            File.Delete(Path.Combine(carpeta, "drenl01.nsd"))
            File.WriteAllText(BaseDatos(carpeta, "01"), "")
            ' False again with an empty database file and no change log.
            Assert.False(ventana.X_EjecutaModif())

            ventana.R_SincroNiZar()
        End Using
        ' Nothing was applied, so nothing was uploaded, yet the order was still downloaded.
        Assert.False(File.Exists(EnServidor(Numero & "_01")))
        Assert.Equal(pedido, File.ReadAllText(Path.Combine(carpeta, "ldroid", "pedido_4.txt")))
    End Sub

End Class
