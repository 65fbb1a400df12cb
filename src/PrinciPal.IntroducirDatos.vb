Imports System.Math


Partial Public Class PrinciPal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Copies the company's flat data files into the SQLite database named by CommandStringQLite in
    ''' one pass. The tables filled are company, articles, barcodes, invoices, pending payments,
    ''' customers, offers, sales, prices, stock, movements, payment methods and users. Each table
    ''' name gets the ComunSQL suffix, so "articles_" with ComunSQL "01" gives "articles_01". Every
    ''' row is built by joining DatoToSQL results into an INSERT string, and the ProgressBar Barra
    ''' advances as records are read.
    ''' </summary>
    Sub IntroducirDatos()

        Dim INI As New cIniArray, Leidos As Long, SqlVar As String, SqlVar1 As String, SeSQL As Data.SQLite.SQLiteCommand

        Dim NConn As New System.Data.SQLite.SQLiteConnection, ComanT As Data.SQLite.SQLiteCommand

        Dim NombreTabla As String, ApuntesAnteriores As Long

        Dim oGUtil As New NSGUTIL.Util
        ' Runs before any file is opened and before the ActivYear and FolderYear values are read
        ' below.
        BuscarEjercicioAnterior()

        ' Each file name is the base name plus Comun, opened from the Direc folder. The NSFile
        ' objects are form fields, so they stay open until the CloseDB calls at the end of this
        ' method.
        ArtiC.OpenFile(Direc & "\artic" & Comun, Direc)
        ApunT.OpenFile(Direc & "\apunt" & Comun, Direc)
        _customerFile.OpenFile(Direc & "\ges10" & Comun, Direc)
        _stockFile.OpenFile(Direc & "\aralm" & Comun, Direc)
        _articlePriceFile.OpenFile(Direc & "\arpvp" & Comun, Direc)
        _articleOfferFile.OpenFile(Direc & "\ofear" & Comun, Direc)
        _customerOfferFile.OpenFile(Direc & "\ofcli" & Comun, Direc)
        _customerDetailFile.OpenFile(Direc & "\cldet" & Comun, Direc)
        _invoiceFile.OpenFile(Direc & "\factu" & Comun, Direc)
        PpagV.OpenFile(Direc & "\ppagv" & Comun, Direc)
        CBarrA.OpenFile(Direc & "\barra" & Comun, Direc)
        If ActivYear = True Then
            ' The previous year's movement file is opened only when ActivYear is True. Its folder
            ' comes from FolderYear(2) and its suffix from FolderYear(1), not from Direc and
            ' Comun.
            ApuntOld.OpenFile(FolderYear(2) & "\apunt" & FolderYear(1), FolderYear(2))
        End If

        ' Because the NSFile objects are form fields, a filter left from an earlier run would
        ' limit the loops below. Clearing it with Filter("") and rewinding with MoveFirst makes
        ' every loop start from the first record of the whole file.
        ArtiC.Filter("") : ArtiC.MoveFirst()
        ApunT.Filter("") : ApunT.MoveFirst()
        _customerFile.Filter("") : _customerFile.MoveFirst()
        _stockFile.Filter("") : _stockFile.MoveFirst()
        _articlePriceFile.Filter("") : _stockFile.MoveFirst()
        _articleOfferFile.Filter("") : _articleOfferFile.MoveFirst()
        _customerOfferFile.Filter("") : _customerOfferFile.MoveFirst()
        _customerDetailFile.Filter("") : _customerDetailFile.MoveFirst()
        _invoiceFile.Filter("") : _invoiceFile.MoveFirst()
        PpagV.Filter("") : PpagV.MoveFirst()
        If ActivYear = True Then
            ApuntOld.Filter("") : ApuntOld.MoveFirst()
            ' When ActivYear is False this is never set and keeps the Long default of 0, so the
            ' progress maximum below is unchanged.
            ApuntesAnteriores = ApuntOld.RecordCount
        End If

        ' Uses its own connection rather than the shared cnSQL. It must be open before
        ' BeginTransaction and before any command runs on it.
        NConn.ConnectionString = CommandStringQLite
        NConn.Open()

        ' Every INSERT below runs on NConn inside this single transaction. None of the rows are
        ' committed until the Commit after the user loop.
        Dim oTrasactionQlite = NConn.BeginTransaction

        NombreTabla = "companies"
        ' Writes one companies row: codigo from ComunSQL, then keys "1" to "10" of section EMPRESA
        ' in the ges00net<Comun>.ini file, in column order. A missing key falls back to the ""
        ' default passed to LeeINI.
        SqlVar = "INSERT INTO " + NombreTabla + "(codigo,nombre,direccion,poblacion,provincia,pais,tlf,fax,www,mail,nif) values (" + DatoToSQL(ComunSQL) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "1", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "2", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "3", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "4", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "5", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "6", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "7", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "8", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "9", "")) + "," + DatoToSQL(INI.LeeINI(Direc & "\ges00net" & Comun & ".ini", "EMPRESA", "10", "")) + ");"
        ComanT = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
        ComanT.ExecuteNonQuery()
        ComanT.Dispose()
        ComanT = Nothing

        ' The maximum is the sum of the record counts of every looped source file except the user
        ' and barcode files, which do not advance the bar. Each loop checks Leidos against it
        ' before setting Value, because a ProgressBar throws when Value is outside Minimum to
        ' Maximum.
        Barra.Minimum = 1
        'introduccir datos de articulos
        Barra.Maximum = ArtiC.RecordCount + _customerFile.RecordCount + ApunT.RecordCount + _articlePriceFile.RecordCount + _stockFile.RecordCount + _articleOfferFile.RecordCount + _customerOfferFile.RecordCount + _customerDetailFile.RecordCount + _invoiceFile.RecordCount + PpagV.RecordCount + ApuntesAnteriores

        ' Leidos counts records read across all the following loops, not per table.
        NombreTabla = "articles_" & ComunSQL
        Leidos = 0
        Do While ArtiC.Eof = False
            ' Articles with "bloquear articulo" equal to "s" (any case), or rejected by
            ' FiltroLockToPass, jump straight to MoveNext. They are also not counted in Leidos, so
            ' the bar lags by the number skipped.
            If LCase(ArtiC.Fields("bloquear articulo")) = "s" Then GoTo SiguienteArticulo
            If FiltroLockToPass(ArtiC, "artic") = True Then GoTo SiguienteArticulo
            ' The two IVA/IGIC columns are looked up in _vatTable. Val of fields 39 and 69 picks
            ' the row and column 2 holds the value, so a field "3" reads _vatTable(3, 2).
            ' Non-numeric text gives Val 0, which means row 0. A value above 20 is outside the
            ' array and throws.
            SqlVar = "INSERT INTO " + NombreTabla + "(codigo,cbarras,cbarrasbulto,descripcion,refprov,familia,subfamilia,marca,aiem,bloqueo,ivaigicventa,ivaigiccompra,motivo,observaciones,udsbulto,lotes,series) values (" + DatoToSQL(ArtiC.KField(1, 0)) + "," + DatoToSQL(ArtiC.KField(44, 0)) + "," + DatoToSQL(ArtiC.KField(45, 0)) + "," + DatoToSQL(ArtiC.KField(2, 0)) + "," + DatoToSQL(ArtiC.KField(3, 0)) + "," + DatoToSQL(ArtiC.KField(26, 0)) + "," + DatoToSQL(ArtiC.KField(36, 0)) + "," + DatoToSQL(ArtiC.KField(53, 0)) + "," + DatoToSQL(ArtiC.KField(79, 0)) + "," + DatoToSQL(ArtiC.KField(42, 0)) + "," + DatoToSQL(_vatTable(Val(ArtiC.KField(39, 0)), 2)) + "," + DatoToSQL(_vatTable(Val(ArtiC.KField(69, 0)), 2)) + "," + DatoToSQL(ArtiC.KField(43, 0)) + "," + DatoToSQL(ArtiC.Fields("observaciones")) + "," + DatoToSQL(ArtiC.KField(40, 0)) + "," + DatoToSQL(Trim(ArtiC.KField(59, 0))) + "," + DatoToSQL(Trim(ArtiC.KField(60, 0))) + ");"
            SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
            SeSQL.ExecuteNonQuery()
            SeSQL.Dispose()
            SeSQL = Nothing
            Leidos = Leidos + 1
            If Leidos <= Barra.Maximum Then Barra.Value = Leidos

            'insertamos el primer codigo de barras para la unidad
            If Trim(ArtiC.KField(44, 0)) > " " Then
                ' Reached only when field 44 is not blank after trimming. The unit barcode is
                ' stored in barras with type "UDS" and linked to the trimmed article code.
                SqlVar1 = "barras_" & ComunSQL
                SqlVar = "INSERT INTO " + SqlVar1 + "(codebarras, typecode, codearticulo) values (" + DatoToSQL(Trim(ArtiC.KField(44, 0))) + "," + DatoToSQL("UDS") + "," + DatoToSQL(Trim(ArtiC.KField(1, 0))) + ");"
                ComanT = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                ComanT.ExecuteNonQuery()
                ComanT.Dispose()
                ComanT = Nothing
            End If

            'insertamos el primer codigo de barras para el bulto
            If Trim(ArtiC.KField(45, 0)) > " " Then
                ' Same as the unit barcode, but uses field 45 and type "BUL" for the bulk barcode.
                SqlVar1 = "barras_" & ComunSQL
                SqlVar = "INSERT INTO " + SqlVar1 + "(codebarras, typecode, codearticulo) values (" + DatoToSQL(Trim(ArtiC.KField(45, 0))) + "," + DatoToSQL("BUL") + "," + DatoToSQL(Trim(ArtiC.KField(1, 0))) + ");"
                ComanT = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                ComanT.ExecuteNonQuery()
                ComanT.Dispose()
                ComanT = Nothing
            End If

' Target of both skip conditions, so a blocked article still moves to the next record and the loop
' cannot repeat it.
SiguienteArticulo:
            ArtiC.MoveNext()
        Loop


        ' Invoices are sent only when ModulosToSend contains "1" anywhere. For example "01" sends
        ' both this block and the pending-payment block below.
        If InStr(ModulosToSend, "1") > 0 Then

            NombreTabla = "factu_" & ComunSQL

            Do While _invoiceFile.Eof = False

                ' Declared inside the loop with initialisers, so each record starts as "D" with
                ' amount 0.
                Dim debe_haber As String = "D", cantidad As Double = 0

                If DatNumeric(_invoiceFile.Fields("importe debe")) <> 0 Then
                    debe_haber = "D" : cantidad = DatNumeric(_invoiceFile.Fields("importe debe"))
                End If

                ' Checked after the debit test, so when both amounts are non-zero the credit wins.
                ' Debit 10 and credit 5 give "H" with 5, and both zero gives "D" with 0.
                If DatNumeric(_invoiceFile.Fields("importe haber")) <> 0 Then
                    debe_haber = "H" : cantidad = DatNumeric(_invoiceFile.Fields("importe haber"))
                End If

                ' Rows with a blank cuenta are not inserted, but they are still counted for the
                ' progress bar.
                If Trim(_invoiceFile.Fields("cuenta")) > " " Then

                    SqlVar = "INSERT INTO " + NombreTabla + "(cuenta,nombre,fecha,concepto,tipo,importe) values (" + DatoToSQL(_invoiceFile.Fields("cuenta")) + "," + DatoToSQL(_invoiceFile.Fields("titulo de la cuenta")) + "," + DatoToSQL(CFECHAChange(_invoiceFile.Fields("fecha"))) + "," + DatoToSQL(_invoiceFile.Fields("descripcion")) + "," + DatoToSQL(debe_haber) + "," + DatoToSQL(Trim(cantidad)) + ");"
                    SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                    SeSQL.ExecuteNonQuery()
                    SeSQL.Dispose()
                    SeSQL = Nothing
                End If
                Leidos = Leidos + 1

                If Leidos <= Barra.Maximum Then Barra.Value = Leidos
                ' DoEvents lets the form repaint the bar and handle input while this long loop
                ' runs on the UI thread.
                Application.DoEvents()

                _invoiceFile.MoveNext()

            Loop


        End If

        ' Pending payments are sent only when ModulosToSend contains "0".
        If InStr(ModulosToSend, "0") > 0 Then

            NombreTabla = "ppagv_" & ComunSQL

            Dim xAgente As String
            Do While PpagV.Eof = False

                ' Reuses the customer file to find the agent for this payment's codigo. This
                ' leaves _customerFile filtered, which is why the customer loop below clears the
                ' filter and rewinds first.
                _customerFile.Filter("codigo = " + PpagV.Fields("codigo"))
                If _customerFile.RecordCount > 0 Then
                    xAgente = Trim(_customerFile.Fields("agente"))
                Else
                    ' When no customer matches the codigo, the agent falls back to "00".
                    xAgente = "00"
                End If

                SqlVar = "INSERT INTO " + NombreTabla + "(cuenta,nombre,fecha,tipo,documento,agente,importe) values (" + DatoToSQL(PpagV.Fields("codigo")) + "," + DatoToSQL(PpagV.Fields("nombre")) + "," + DatoToSQL(CFECHAChange(PpagV.Fields("fecha"))) + "," + DatoToSQL(PpagV.Fields("tipo")) + "," + DatoToSQL(PpagV.Fields("factura")) + "," + DatoToSQL(xAgente) + "," + DatoToSQL(PpagV.Fields("deuda actual")) + ");"
                SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                SeSQL.ExecuteNonQuery()
                SeSQL.Dispose()
                SeSQL = Nothing


                Leidos = Leidos + 1

                If Leidos <= Barra.Maximum Then Barra.Value = Leidos
                Application.DoEvents()

                PpagV.MoveNext()

            Loop

        End If

        ' Without this reset, the customer export would see only the customer last matched by the
        ' pending-payment loop.
        _customerFile.Filter("")
        _customerFile.MoveFirst()

        NombreTabla = "clients_" & ComunSQL
        Dim xTipo As String

        Do While _customerFile.Eof = False

            xTipo = Trim(_customerFile.Fields("tipo pvp"))
            ' A customer with "bloquear pvp" set to "s" gets "99" in front of its price type, so
            ' type "3" is sent as "993".
            If LCase(Trim(_customerFile.Fields("bloquear pvp"))) = "s" Then xTipo = "99" + xTipo
            ' The banco column joins fields 16 to 19 into one string with no separator.
            SqlVar = "INSERT INTO " + NombreTabla + "(agente,fpago,tipopvp,dtoespecial,dtolineal,codigo,nombre,rsocial,NIFCIF,cbarras,direccion,poblacion,provincia,tlf,email,contactar,banco,cp,pais,movil,bloqueado) values (" + DatoToSQL(_customerFile.KField(25, 0)) + "," + DatoToSQL(_customerFile.KField(23, 0)) + "," + DatoToSQL(xTipo) + "," + DatoToSQL(_customerFile.KField(27, 0)) + "," + DatoToSQL(_customerFile.KField(26, 0)) + "," + DatoToSQL(_customerFile.KField(1, 0)) + "," + DatoToSQL(_customerFile.KField(2, 0)) + "," + DatoToSQL(_customerFile.KField(45, 0)) + "," + DatoToSQL(_customerFile.KField(35, 0)) + "," + DatoToSQL(_customerFile.KField(44, 0)) + "," + DatoToSQL(_customerFile.KField(4, 0)) + "," + DatoToSQL(_customerFile.KField(5, 0)) + "," + DatoToSQL(_customerFile.KField(6, 0)) + "," + DatoToSQL(_customerFile.KField(10, 0)) + "," + DatoToSQL(_customerFile.KField(22, 0)) + "," + DatoToSQL(_customerFile.KField(15, 0)) + "," + DatoToSQL(_customerFile.KField(16, 0) + _customerFile.KField(17, 0) + _customerFile.KField(18, 0) + _customerFile.KField(19, 0)) + "," + DatoToSQL(_customerFile.KField(8, 0)) + "," + DatoToSQL(_customerFile.KField(7, 0)) + "," + DatoToSQL(_customerFile.KField(14, 0)) + "," + DatoToSQL(_customerFile.KField(47, 0)) + ");"
            SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
            SeSQL.ExecuteNonQuery()
            SeSQL.Dispose()
            SeSQL = Nothing
            Leidos = Leidos + 1

            If Leidos <= Barra.Maximum Then Barra.Value = Leidos
            Application.DoEvents()

            _customerFile.MoveNext()
        Loop


        NombreTabla = "ofertascli_" & ComunSQL


        Do While _customerOfferFile.Eof = False
            ' Both date fields go through CFECHAChange before DatoToSQL, the same way the invoice
            ' and payment dates are handled.
            SqlVar = "INSERT INTO " + NombreTabla + "(codigocliente,tipooferta,codigomarca,codigofamilia,codigosubfamilia,codigoarticulo,precio,descuento,desdefecha,hastafecha,tipopvp,beneficio) values (" + DatoToSQL(_customerOfferFile.KField(1, 0)) + "," + DatoToSQL(_customerOfferFile.KField(10, 0)) + "," + DatoToSQL(_customerOfferFile.KField(11, 0)) + "," + DatoToSQL(_customerOfferFile.KField(12, 0)) + "," + DatoToSQL(_customerOfferFile.KField(13, 0)) + "," + DatoToSQL(_customerOfferFile.KField(14, 0)) + "," + DatoToSQL(_customerOfferFile.KField(16, 0)) + "," + DatoToSQL(_customerOfferFile.KField(17, 0)) + "," + DatoToSQL(CFECHAChange(_customerOfferFile.KField(18, 0))) + "," + DatoToSQL(CFECHAChange(_customerOfferFile.KField(19, 0))) + "," + DatoToSQL(_customerOfferFile.KField(20, 0)) + "," + DatoToSQL(_customerOfferFile.KField(21, 0)) + ");"
            SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
            SeSQL.ExecuteNonQuery()
            SeSQL.Dispose()
            SeSQL = Nothing
            Leidos = Leidos + 1

            If Leidos <= Barra.Maximum Then Barra.Value = Leidos
            Application.DoEvents()

            _customerOfferFile.MoveNext()
        Loop

        NombreTabla = "ventascli_" & ComunSQL

        Do While _customerDetailFile.Eof = False

            ' Sales rows with a blank customer code are skipped but still counted.
            If Trim(_customerDetailFile.KField(1, 0)) > " " Then

                SqlVar = "INSERT INTO " + NombreTabla + "(codigocliente,mes,year,importe) values (" + DatoToSQL(_customerDetailFile.KField(1, 0)) + "," + DatoToSQL(_customerDetailFile.KField(20, 0)) + "," + DatoToSQL(_customerDetailFile.KField(21, 0)) + "," + DatoToSQL(_customerDetailFile.KField(14, 0)) + ");"
                SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                SeSQL.ExecuteNonQuery()
                SeSQL.Dispose()
                SeSQL = Nothing
            End If


            Leidos = Leidos + 1

            If Leidos <= Barra.Maximum Then Barra.Value = Leidos
            Application.DoEvents()

            _customerDetailFile.MoveNext()
        Loop

        NombreTabla = "ofertasart_" & ComunSQL

        Do While _articleOfferFile.Eof = False
            ' Unlike the customer-offer export, fields 18 and 20 are written as they are, with no
            ' date conversion, into paraeldescuento and tipopvp.
            SqlVar = "INSERT INTO " + NombreTabla + "(codigocliente,tipooferta,codigomarca,codigofamilia,codigosubfamilia,codigoarticulo,precio,descuento,paraeldescuento,tipopvp,beneficio) values (" + DatoToSQL(_articleOfferFile.KField(1, 0)) + "," + DatoToSQL(_articleOfferFile.KField(10, 0)) + "," + DatoToSQL(_articleOfferFile.KField(11, 0)) + "," + DatoToSQL(_articleOfferFile.KField(12, 0)) + "," + DatoToSQL(_articleOfferFile.KField(13, 0)) + "," + DatoToSQL(_articleOfferFile.KField(14, 0)) + "," + DatoToSQL(_articleOfferFile.KField(16, 0)) + "," + DatoToSQL(_articleOfferFile.KField(17, 0)) + "," + DatoToSQL(_articleOfferFile.KField(18, 0)) + "," + DatoToSQL(_articleOfferFile.KField(20, 0)) + "," + DatoToSQL(_articleOfferFile.KField(21, 0)) + ");"
            SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
            SeSQL.ExecuteNonQuery()
            SeSQL.Dispose()
            SeSQL = Nothing
            Leidos = Leidos + 1

            If Leidos <= Barra.Maximum Then Barra.Value = Leidos
            Application.DoEvents()

            _articleOfferFile.MoveNext()
        Loop

        NombreTabla = "arpvp_" & ComunSQL
        ' This reset also repairs the file position, since the opening block rewound _stockFile
        ' instead of this file.
        _articlePriceFile.Filter("")
        _articlePriceFile.MoveFirst()

        Do While _articlePriceFile.Eof = False

            ' Only price rows whose price type (field 10) is above zero are exported.
            If Val(_articlePriceFile.KField(10, 0)) > 0 Then

                ' A blank PvpToSend means no price-type selection, so every type above zero is
                ' exported.
                If Trim(PvpToSend) < " " Then
                    SqlVar = "INSERT INTO " + NombreTabla + "(descuento,pvp,tipopvp,codearticle) values (" + DatoToSQL(_articlePriceFile.KField(5, 0)) + "," + DatoToSQL(_articlePriceFile.KField(4, 0)) + "," + DatoToSQL(_articlePriceFile.KField(10, 0)) + "," + DatoToSQL(_articlePriceFile.KField(1, 0)) + ");"
                    ComanT = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                    ComanT.ExecuteNonQuery()
                    ComanT.Dispose()
                    ComanT = Nothing

                Else
                    If Trim(PvpToSend) > " " Then
                        ' Otherwise the type is padded to two digits and followed by a dot before
                        ' searching PvpToSend. Type 3 becomes "03.", so it matches a list like
                        ' "01.03." but not "01.13.".
                        If InStr(PvpToSend, Format(Val(_articlePriceFile.KField(10, 0)), "00") & ".") > 0 Then
                            SqlVar = "INSERT INTO " + NombreTabla + "(descuento,pvp,tipopvp,codearticle) values (" + DatoToSQL(_articlePriceFile.KField(5, 0)) + "," + DatoToSQL(_articlePriceFile.KField(4, 0)) + "," + DatoToSQL(_articlePriceFile.KField(10, 0)) + "," + DatoToSQL(_articlePriceFile.KField(1, 0)) + ");"
                            ComanT = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                            ComanT.ExecuteNonQuery()
                            ComanT.Dispose()
                            ComanT = Nothing
                        End If
                    End If
                End If

            End If


            Leidos = Leidos + 1

            If Leidos <= Barra.Maximum Then Barra.Value = Leidos
            Application.DoEvents()

            _articlePriceFile.MoveNext()
        Loop

        NombreTabla = "aralm_" & ComunSQL
        _stockFile.Filter("")
        _stockFile.MoveFirst()

        Do While _stockFile.Eof = False

            ' Stock rows are exported only when the warehouse field 8 is above zero.
            If Val(_stockFile.KField(8, 0)) > 0 Then

                SqlVar = "INSERT INTO " + NombreTabla + "(codearticle,almacen,existencias) values (" + DatoToSQL(_stockFile.KField(1, 0)) + "," + DatoToSQL(_stockFile.KField(8, 0)) + "," + DatoToSQL(_stockFile.KField(3, 0)) + ");"
                SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                SeSQL.ExecuteNonQuery()
                SeSQL.Dispose()
                SeSQL = Nothing
            End If


            Leidos = Leidos + 1

            If Leidos <= Barra.Maximum Then Barra.Value = Leidos
            Application.DoEvents()

            _stockFile.MoveNext()
        Loop


        Dim ElHistorico As Boolean
        ElHistorico = False
        ' The value "-1" skips the movement export entirely, for both the current and the previous
        ' year.
        If fechahistoricoparatraspasar = "-1" Then ElHistorico = True

        If ElHistorico = False Then

            Dim Filtrar As String
            Filtrar = ""

            If fechahistoricoparatraspasar = "" Then
                Filtrar = ""
            Else
                ' A blank value exports every movement. Any other value becomes the NSFile filter
                ' "fecha >= <value>".
                Filtrar = "fecha >= " & fechahistoricoparatraspasar
            End If
            NombreTabla = "apunt_" & ComunSQL
            ApunT.Filter(Filtrar)
            ApunT.MoveFirst()
            Do While ApunT.Eof = False
                ' Movements of type "Q" or "R", and movements with a blank article code, are left
                ' out.
                If ApunT.KField(14, 0) <> "Q" And ApunT.KField(14, 0) <> "R" And Trim(ApunT.KField(2, 0)) > " " Then
                    ' Rows whose field 11 is not a valid date are skipped, since that field is
                    ' passed to CFECHAChange to fill the fecha column.
                    If IsDate(ApunT.KField(11, 0)) = True Then

                        SqlVar = "INSERT INTO " + NombreTabla + "(fecha,tipo,documento,almacen,codearticle,uds,precio,descuento,ivaigic,codcliente) values (" + DatoToSQL(CFECHAChange(ApunT.KField(11, 0))) + "," + DatoToSQL(ApunT.KField(14, 0)) + "," + DatoToSQL(ApunT.KField(10, 0)) + "," + DatoToSQL(ApunT.KField(8, 0)) + "," + DatoToSQL(ApunT.KField(2, 0)) + "," + DatoToSQL(ApunT.KField(3, 0)) + "," + DatoToSQL(ApunT.KField(4, 0)) + "," + DatoToSQL(ApunT.KField(5, 0)) + "," + DatoToSQL(ApunT.KField(37, 0)) + "," + DatoToSQL(ApunT.KField(12, 0)) + ");"
                        SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                        SeSQL.ExecuteNonQuery()
                        SeSQL.Dispose()
                        SeSQL = Nothing

                    End If
                End If
                Leidos = Leidos + 1

                If Leidos <= Barra.Maximum Then Barra.Value = Leidos
                Application.DoEvents()

                ApunT.MoveNext()
            Loop

            If ActivYear = True Then

                NombreTabla = "apunt_" & ComunSQL
                ' Previous-year movements use the same date filter and the same exclusions, and go
                ' into the same apunt table as the current year's rows.
                ApuntOld.Filter(Filtrar)
                ApuntOld.MoveFirst()
                Do While ApuntOld.Eof = False
                    If ApuntOld.KField(14, 0) <> "Q" And ApuntOld.KField(14, 0) <> "R" And Trim(ApuntOld.KField(2, 0)) > " " Then
                        If IsDate(ApuntOld.KField(11, 0)) = True Then

                            SqlVar = "INSERT INTO " + NombreTabla + "(fecha,tipo,documento,almacen,codearticle,uds,precio,descuento,ivaigic,codcliente) values (" + DatoToSQL(CFECHAChange(ApuntOld.KField(11, 0))) + "," + DatoToSQL(ApuntOld.KField(14, 0)) + "," + DatoToSQL(ApuntOld.KField(10, 0)) + "," + DatoToSQL(ApuntOld.KField(8, 0)) + "," + DatoToSQL(ApuntOld.KField(2, 0)) + "," + DatoToSQL(ApuntOld.KField(3, 0)) + "," + DatoToSQL(ApuntOld.KField(4, 0)) + "," + DatoToSQL(ApuntOld.KField(5, 0)) + "," + DatoToSQL(ApuntOld.KField(37, 0)) + "," + DatoToSQL(ApuntOld.KField(12, 0)) + ");"
                            SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                            SeSQL.ExecuteNonQuery()
                            SeSQL.Dispose()
                            SeSQL = Nothing

                        End If
                    End If
                    Leidos = Leidos + 1

                    If Leidos <= Barra.Maximum Then Barra.Value = Leidos
                    Application.DoEvents()

                    ApuntOld.MoveNext()
                Loop

            End If

        End If

        NombreTabla = "formaspago_" & ComunSQL
        Dim concepto As String, ccN As Integer
        Dim oExecuteNonQueryqq As Data.SQLite.SQLiteCommand

        concepto = ""
        ' Tries payment concept codes 1 to 99. Each code is formatted as "01" to "99" for the
        ' lookup in pago.con.
        ccN = 1
        Do
            Call oGUtil.OpenConceptos(Direc & "\pago.con", Format(ccN, "00"), 2, False, concepto, False, Nothing, True, False)
            ' A row is inserted only when concepto is not blank after the lookup. The numeric ccN
            ' is stored as codefp, not the formatted code.
            If Trim(concepto) > " " Then
                SqlVar = "INSERT INTO " + NombreTabla + "(codefp,desfp) values (" + DatoToSQL(ccN) + "," + DatoToSQL(concepto) + ");"
                oExecuteNonQueryqq = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
                oExecuteNonQueryqq.ExecuteNonQuery()
                oExecuteNonQueryqq.Dispose()
                oExecuteNonQueryqq = Nothing
            End If

            ccN = ccN + 1

        Loop Until ccN > 99

        ' Extra barcodes from the barra file are all stored as "UDS". Leidos is reset here, and
        ' this loop and the user loop do not move the bar.
        SqlVar1 = "barras_" & ComunSQL
        Leidos = 0
        CBarrA.Filter("")
        CBarrA.MoveFirst()
        Do While CBarrA.Eof = False
            SqlVar = "INSERT INTO " + SqlVar1 + "(codebarras, typecode, codearticulo) values (" + DatoToSQL(Trim(CBarrA.Fields("codigo de barras"))) + "," + DatoToSQL("UDS") + "," + DatoToSQL(Trim(CBarrA.Fields("codigo de articulo"))) + ");"
            SeSQL = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
            SeSQL.ExecuteNonQuery()
            SeSQL.Dispose()
            SeSQL = Nothing
            CBarrA.MoveNext()

        Loop

        NombreTabla = "usuarios_" & ComunSQL

        Dim RsUser As NSNFileControL.NSFile
        RsUser = New NSNFileControL.NSFile
        ' The user file is opened only for this step, using the same Direc and Comun naming, and
        ' is closed right after the loop.
        RsUser.OpenFile(Direc & "\litus" & Comun, Direc)
        RsUser.Filter("")
        RsUser.MoveFirst()
        Dim ClaveConPass As String
        Dim ClaveSinPassQ As String

        Do While RsUser.Eof = False

            ClaveConPass = Trim(RsUser.Fields("clave"))
            ' The value written to the clave column is the result of ClaveSinPass, not the raw
            ' "clave" field.
            ClaveSinPassQ = ClaveSinPass(ClaveConPass)

            SqlVar = "INSERT INTO " + NombreTabla + "(usuario,clave,nombre,activpedido,activcobro,activreparto,activinventario,agentepedido,agentecobro,agentereparto,almaceninventario,activconfiguracion,userpedidoadd,usercobroadd,userrepartoadd,alminventarioadd) values (" + DatoToSQL(Trim(RsUser.Fields("usuario"))) + "," + DatoToSQL(ClaveSinPassQ) + "," + DatoToSQL(Trim(RsUser.Fields("nombre"))) + "," + DatoToSQL(Trim(RsUser.Fields("permitir pedidos"))) + "," + DatoToSQL(Trim(RsUser.Fields("permitir cobros"))) + "," + DatoToSQL(Trim(RsUser.Fields("permitir repartos"))) + "," + DatoToSQL(Trim(RsUser.Fields("permitir inventario"))) + "," + DatoToSQL(Trim(RsUser.Fields("pedidos vendedor"))) + "," + DatoToSQL(Trim(RsUser.Fields("cobros vendedor"))) + "," + DatoToSQL(Trim(RsUser.Fields("repartos vendedor"))) + "," + DatoToSQL(Trim(RsUser.Fields("inventario vendedor"))) + ", " + DatoToSQL(Trim(RsUser.Fields("permitir config"))) + ", " + DatoToSQL(Trim(RsUser.Fields("pedidos add"))) + ", " + DatoToSQL(Trim(RsUser.Fields("cobros add"))) + ", " + DatoToSQL(Trim(RsUser.Fields("repartos add"))) + ", " + DatoToSQL(Trim(RsUser.Fields("inventario add"))) + ")"
            oExecuteNonQueryqq = New Data.SQLite.SQLiteCommand(SqlVar, NConn)
            oExecuteNonQueryqq.ExecuteNonQuery()
            oExecuteNonQueryqq.Dispose()
            oExecuteNonQueryqq = Nothing
            Application.DoEvents()
            RsUser.MoveNext()
        Loop

        ' After the user file closes, the transaction is committed. Only then do all inserted rows
        ' become visible to other connections.
        RsUser.CloseDB()
        'Finalizar
        oTrasactionQlite.Commit()

        ' The connection is closed after the commit, then every file opened at the start is
        ' closed. ApuntOld is closed only under the same ActivYear test that opened it.
        NConn.Close()
        ArtiC.CloseDB()
        ApunT.CloseDB()
        _customerFile.CloseDB()
        _stockFile.CloseDB()
        _articlePriceFile.CloseDB()
        _articleOfferFile.CloseDB()
        _customerOfferFile.CloseDB()
        _customerDetailFile.CloseDB()
        _invoiceFile.CloseDB()
        PpagV.CloseDB()
        CBarrA.CloseDB()
        If ActivYear = True Then ApuntOld.CloseDB()


    End Sub

End Class
