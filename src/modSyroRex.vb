' Shared data layer and helpers for an invoicing program. Module-wide records hold the company
' data, the VAT list and the default rows, and a single OleDb connection reaches the database
' file. The helper functions convert typed text and spell amounts in Spanish words. The other
' routines manage delivery notes (Albaranes), invoices (Facturas), their lines (Detalles) and
' payment receipts (Recibos). AbrirBaseDatos must run before the invoicing routines, because it
' fills LIva, regEmp and the default records they read. FacturarAlbaran attaches a note to an
' invoice and refreshes the invoice; QuitFacturarAlbaran reverses that, and EliminarAlbaran and
' EliminarFactura build on it. Every database routine opens the shared connection when it is
' closed and closes it before returning, so a caller must reopen it after each nested call.
Imports System.Data.OleDb

Module modSyroRex
    'Registros en los que se guarda los datos de la empresa
    Public regEmp As datEmp                 ' Datos de la empresa
    Public regCli As datCli                 ' Datos de los clientes
    Public regProv As datProv               ' Datos de los Proveedores
    Public regProd As datProd               ' Datos de Productos
    Public regFam As datFam                 ' Datos de Familias
    Public regFP As datFP                   ' Datos de Formas de Pago
    Public regIva As datIva                 ' Datos de Tipos de IVA
    ''' <summary>
    ''' Rebuilt by AbrirBaseDatos with one entry per Iva row. FacturarAlbaran and
    ''' QuitFacturarAlbaran look up rates here by Iva_Id. They also use the base, civa and crec
    ''' members as per-rate accumulators, zeroing them before each total, so those members describe
    ''' the last invoice that was totalled.
    ''' </summary>
    Public LIva() As datIva                 ' Lista de Datos de IVAs
    ''' <summary>
    ''' The invoicing routines below declare their own local regAlb and regFra, which hide these
    ''' module fields, so those routines neither read nor change them.
    ''' </summary>
    Public regAlb As datAlb                 ' Datos de los Albaranes
    Public regFra As datFra                 ' Datos de las Facturas
    Public regCFra As datCFra               ' Artículos de las Facturas de Compras
    Public regCDFra As datCDFra             ' Detalles de los Artículos de Compras
    Public regRec As datRec                 ' Datos de los Recibos
    Public regER As datER                   ' Datos de los Entes Registrados
    Public regRIva As datRIva               ' Datos de los regimen de IVA
    Public regLibIngresos As datLibIngresos ' Datos para el Libro de Ingresos
    Public regLibGastos As datLibGastos     ' Datos para el Libro de Gastos
    Public regCoIng As datCoIng             ' Datos de la Cta. Operativa Ingresos
    Public regCoGas As datCoGas             ' Datos de la Cta. Operativa Gastos
    Public regLIIva As datLIIva             ' Datos para el Libro de Facturas Emitidass
    Public regLGIva As datLGIva             ' Datos para el Libro de Facturas Recibidas
    Public regInmov As datInmov             ' Datos de los Bienes de Inversión

    'Registros de Valores por defecto
    Public regFPdef As datFP                'Forma de pago por defecto
    ''' <summary>
    ''' Filled by AbrirBaseDatos with the family named TEXT, just as regFPdef above is filled with
    ''' the Contado form of payment. FacturarAlbaran tags each note's heading line with this family,
    ''' and it uses regFPdef when an invoice's FP_Id no longer exists.
    ''' </summary>
    Public regFamdef As datFam              'Familia por defecto
    ''' <summary>
    ''' Holds the Iva row named Exento, which is seeded with zero rate and zero surcharge if
    ''' missing. It is used as the VAT of heading lines and of the seeded TEXTO product.
    ''' </summary>
    Public regIvadef As datIva              'IVA por defecto
    Public regRIvadef As datRIva            'Regimen de IVA de la empresa
    ''' <summary>
    ''' Holds the product named TEXTO. Every heading line that FacturarAlbaran inserts points to it.
    ''' </summary>
    Public regProddef As datProd            ' Producto para TEXTO

    Public regRIvaNormal, regRIvaREquiv, regRIvaExento As Long
    Public SelectItem As Boolean

    ''' <summary>
    ''' strArchivo is the database file path that AbrirBaseDatos puts into strConexion;
    ''' strArchivoName is only shown in the main window title.
    ''' </summary>
    Public strArchivo, strArchivoName, strArchivoConfig, strDirectorio, strDirArchivo, strConexion As String
    ''' <summary>
    ''' The one connection shared by every routine here. Each routine opens it when closed and
    ''' closes it before returning. A routine that calls another must therefore check it and reopen
    ''' it after the call, as QuitFacturarAlbaran, EliminarAlbaran and EliminarFactura do.
    ''' </summary>
    Public ConexionConBD As System.Data.OleDb.OleDbConnection
    Public gProgramaDemo As Boolean

    ''' <summary>
    ''' Runs the message loop with MDIFra as the main form; the program ends when that form closes.
    ''' </summary>
    Sub Main()
        Application.Run(MDIFra)
    End Sub

    ''' <summary>
    ''' Rounds half away from zero by adding plus or minus 0.5 at the chosen scale and then dropping
    ''' the rest with Fix. With Redondear False it only truncates. Examples: 2.5 at 0 decimals gives
    ''' 3 and -2.5 gives -3, while 2.59 at 1 decimal without rounding goes 25.9 → 25 → 2.5. The
    ''' result is still a Double. The invoicing code applies it to each line and each quota before
    ''' summing.
    ''' </summary>
    Public Function FormatNum(ByVal dblNumero As Double, ByVal intDec As Integer, Optional ByVal Redondear As Boolean = True) As Double
        Dim Coma5, Deci, Numero As Double
        If Redondear Then
            If dblNumero < 0 Then Coma5 = -0.5 Else Coma5 = 0.5
        Else
            Coma5 = 0
        End If
        ' Deci is the scale factor, 100 for two decimals. A negative intDec rounds to tens or
        ' hundreds instead: 123 at -1 gives 12.3 + 0.5, which Fix turns into 12, and that becomes
        ' 120.
        Deci = 10 ^ intDec
        Numero = Fix(dblNumero * Deci + Coma5) / Deci
        Return Numero
    End Function

    Public Function ValCDbl(ByVal valor As Object) As Double
        Dim Numero As Double = 0

        Try
            If TypeOf (valor) Is String Then
                If valor.ToString.Contains(",") And valor.ToString.Contains(".") Then
                    valor = valor.ToString.Replace(".", "")
                Else
                    valor = valor.ToString.Replace(".", ",")
                End If
            End If
            Numero = Convert.ToDouble(valor)
        Catch ex As Exception
            Numero = 0
        End Try

        Return Numero
    End Function

    ''' <summary>
    ''' Same conversion, but the caller decides how dots are read, and there is no check for a comma
    ''' already present. formato True drops the dots as thousands separators, so "1.5" gives 15.
    ''' False turns them into decimal commas, so "1.5" gives 1.5 in a comma culture.
    ''' </summary>
    Public Function ValCDbl(ByVal valor As Object, ByVal formato As Boolean) As Double
        Dim Numero As Double = 0
        Try
            If TypeOf (valor) Is String Then
                If formato Then
                    valor = valor.ToString.Replace(".", "")
                Else
                    valor = valor.ToString.Replace(".", ",")
                End If
            End If
            Numero = Convert.ToDouble(valor)
        Catch ex As Exception
            Numero = 0
        End Try

        Return Numero
    End Function

    ''' <summary>
    ''' Normalises a code: the text is trimmed, upper-cased and cut to varLong characters. A dot
    ''' marks where zeros are inserted so that the result is exactly varLong long. With varLong 9,
    ''' "tx.5" becomes "TX", six zeros and "5", giving "TX0000005". Without a dot the text is
    ''' right-padded with zeros to nine characters, so "AB" gives "AB0000000", and text already
    ''' longer stays as it was cut. Blank input or any exception gives an empty string.
    ''' </summary>
    Public Function ValCodigo(ByVal varDato As String, ByVal varLong As Integer) As String
        Dim Longi As Integer
        Dim strCodigo As String
        Dim Resto As Integer
        Dim Valor As Integer
        Dim ceros As String

        Try
            strCodigo = ""
            varDato = varDato.Trim
            If varDato = "" Then
                ValCodigo = strCodigo
                Exit Function
            Else
                varDato = varDato.ToUpper
                Longi = varDato.Length
                If Longi > varLong Then varDato = varDato.Substring(0, varLong)
                Resto = varDato.IndexOf(".")
                Longi = varDato.Length
                ceros = ""
                If Resto = -1 Then
                    Valor = varLong - Longi
                    strCodigo = varDato.PadRight(9, "0")
                Else
                    ' Longi now counts the characters without the dot, so Valor is the number of
                    ' zeros that brings the code to varLong. It is at least 1, because the text
                    ' was already cut to varLong.
                    Longi -= 1
                    Valor = varLong - Longi
                    ceros = ceros.PadRight(Valor, "0")
                    strCodigo = varDato.Substring(0, Resto) & ceros & varDato.Substring(Resto + 1)
                End If
            End If
        Catch ex As Exception
            strCodigo = ""
        End Try
        Return strCodigo
    End Function

    ''' <summary>
    ''' Completes and reformats a typed date and returns it as text. Four characters are read as day
    ''' and month and get the current year; six are read as day, month and two-digit year; other
    ''' lengths are parsed as typed, in the current culture. Unparseable text falls back to DatError
    ''' taken as a date. tipo "E" or "e" gives day/month/year; anything else gives month/day/year.
    ''' If DatError is not a date either, or anything else throws, DatError's text comes back
    ''' unchanged. valor is only read, although it is passed ByRef.
    ''' </summary>
    Public Function ValCDate(ByRef valor As String, ByVal tipo As String, ByVal DatError As Object) As String
        Dim Longi As Integer
        Dim fechadato As Date
        Dim retDato As String = CType(DatError, String)
        Dim strDato As String
        Try
            strDato = valor
            Longi = strDato.Length
            If Longi = 4 Then
                ' DDMM becomes DD/MM/ followed by the current year; in the next branch DDMMYY
                ' becomes DD/MM/YY.
                strDato = strDato.Insert(2, "/") & "/" & Now.Year
            ElseIf Longi = 6 Then
                strDato = strDato.Insert(2, "/")
                strDato = strDato.Insert(5, "/")
            End If

            If IsDate(strDato) Then
                fechadato = Convert.ToDateTime(strDato)
            Else
                fechadato = CDate(DatError)
            End If
            If tipo = "E" Or tipo = "e" Then
                retDato = Format(fechadato, "dd/MM/yyyy")
            Else
                retDato = Format(fechadato, "MM/dd/yyyy")
            End If

        Catch ex As Exception
            retDato = CType(DatError, String)
        End Try

        Return retDato

    End Function

    ''' <summary>
    ''' Converts any value to text for storing in a record. Nothing and DBNull convert to an empty
    ''' string, so they, like blank text, return DatError. Otherwise the untrimmed text is cut to
    ''' varLong characters when varLong is positive. The invoicing routines use it to turn optional
    ''' note columns into "" instead of DBNull.
    ''' </summary>
    Public Function ValString(ByVal varDato As Object, Optional ByVal varLong As Integer = 0, Optional ByVal DatError As Object = "") As String
        Dim strDato As String
        Dim retDato As String = CType(DatError, String)
        Try
            strDato = Convert.ToString(varDato)
            If IsNothing(strDato) Or strDato.Trim = "" Then
                Return retDato
            End If
            If varLong > 0 And strDato.Length > varLong Then
                retDato = strDato.Substring(0, varLong)
            Else
                retDato = strDato
            End If
        Catch ex As Exception
            retDato = CType(DatError, String)
        End Try
        Return retDato
    End Function

    ''' <summary>
    ''' Reads a database value by kind and returns DatError for Nothing or DBNull. "Text" also
    ''' returns DatError when empty, and otherwise is cut to varLong characters when varLong is
    ''' positive. "Id" becomes a Double, or DatError if it cannot convert. "Boolean" uses
    ''' Convert.ToBoolean outside any Try, so an unconvertible value raises to the caller.
    ''' </summary>
    Public Function ValField(ByVal varDato As Object, ByVal varTipo As String, ByVal varLong As Integer, ByVal DatError As Object) As Object
        Dim retDato As Object = DatError

        Try
            If IsNothing(varDato) Then
                retDato = DatError
                Return retDato
            End If
            If IsDBNull(varDato) Then
                retDato = DatError
                Return retDato
            End If
        Catch ex As Exception
            retDato = DatError
            Return retDato
        End Try

        Select Case varTipo
            Case "Text"
                If varDato = "" Then
                    retDato = DatError
                    Return retDato
                End If
                If varLong > 0 Then
                    retDato = Left(varDato, varLong)
                Else
                    retDato = varDato
                End If
            Case "Date"
            Case "Boolean"
                retDato = Convert.ToBoolean(varDato)
            Case "Id"
                Try
                    retDato = Convert.ToDouble(varDato)
                Catch ex As Exception
                    retDato = DatError
                End Try
        End Select

        Return retDato
    End Function

    ''' <summary>
    ''' Spells the integer part of a number in Spanish words with the first letter capitalised; the
    ''' sign is ignored and Fix drops any fraction. The digits are left-padded to nine, so the text
    ''' covers up to 999,999,999, and are read as three groups of three: t = 7 is the units group, 4
    ''' the thousands and 1 the millions. Each group's words are prepended to linea, so the groups
    ''' are handled from lowest to highest. masculino chooses -o or -a endings, through a $
    ''' placeholder, for the units and thousands groups only.
    ''' </summary>
    Public Function NumberToString(ByVal number As Double, ByVal masculino As Boolean) As String
        Dim linea, masc, fem As String
        Dim j, t, z As Integer
        Dim valor As String

        If number = 0 Then Return ("Cero")
        If number < 0 Then
            number = number * -1
        End If
        valor = CType(Fix(number), String)

        Do While Len(valor) < 9
            valor = "0" & valor
        Loop
        linea = ""
        ' Example, 1500 masculine, padded to "000001500": the units pass gives "quinientos" and,
        ' because the thousands group is 001, puts "mil" in front. The thousands pass adds "un",
        ' which loses its leading "y", and the millions group is zero. After the loop "un mil
        ' quinientos" is cut to "mil quinientos", so the result is "Mil quinientos".
        For t = 7 To 1 Step -3
            If CType(Mid(valor, t, 3), Integer) <> 0 Then
                ' z is the group's last two digits minus 10, so values 0 to 19 pick the words for
                ' 10 to 29. Groups ending in 00–09 or 30–99 fall to Case Else, which builds the
                ' unit word first and then puts the tens word in front of it.
                z = CType(Mid(valor, t + 1, 2), Integer) - 10
                Select Case z
                    Case 0
                        linea = "diez " & linea
                    Case 1
                        linea = "once " & linea
                    Case 2
                        linea = "doce " & linea
                    Case 3
                        linea = "trece " & linea
                    Case 4
                        linea = "catorce " & linea
                    Case 5
                        linea = "quince " & linea
                    Case 6
                        linea = "dieciseis " & linea
                    Case 7
                        linea = "diecisiete " & linea
                    Case 8
                        linea = "dieciocho " & linea
                    Case 9
                        linea = "diecinueve " & linea
                    Case 10
                        linea = "veinte " & linea
                    ' For 21, the units and thousands groups keep the gendered placeholder
                    ' (veintiuno or veintiuna), while the millions group always reads "veintiun".
                    Case 11
                        If t > 1 Then
                            linea = "veintiun$ " & linea
                        Else
                            linea = "veintiun " & linea
                        End If
                    Case 12
                        linea = "veintidos " & linea
                    Case 13
                        linea = "veintitrés " & linea
                    Case 14
                        linea = "veinticuatro " & linea
                    Case 15
                        linea = "veinticinco " & linea
                    Case 16
                        linea = "veintiseis " & linea
                    Case 17
                        linea = "veintisiete " & linea
                    Case 18
                        linea = "veintiocho " & linea
                    Case 19
                        linea = "veintinueve " & linea
                    Case Else
                        ' The unit word is added with a leading "y" and the tens word goes in
                        ' front of it, so 45 reads "cuarenta y cinco". When the tens digit is 0
                        ' nothing goes in front, and the "y " is stripped just after.
                        z = CType(Mid(valor, (t + 2), 1), Integer)
                        Select Case z
                            Case 0
                            Case 1
                                ' t - 1 identifies the group: 6 is the units group (gendered un$),
                                ' 3 is the thousands group (un or una by masculino) and 0 is the
                                ' millions group (always un).
                                Select Case t - 1
                                    Case 6
                                        linea = "y un$ " & linea
                                    Case 3
                                        If masculino Then
                                            linea = "y un " & linea
                                        Else
                                            linea = "y una " & linea
                                        End If
                                    Case 0
                                        linea = "y un " & linea
                                End Select
                            Case 2
                                linea = "y dos " & linea
                            Case 3
                                linea = "y tres " & linea
                            Case 4
                                linea = "y cuatro " & linea
                            Case 5
                                linea = "y cinco " & linea
                            Case 6
                                linea = "y seis " & linea
                            Case 7
                                linea = "y siete " & linea
                            Case 8
                                linea = "y ocho " & linea
                            Case 9
                                linea = "y nueve " & linea
                        End Select
                        z = CType(Mid(valor, (t + 1), 1), Integer)
                        Select Case z
                            Case 0
                            Case 3
                                linea = "treinta " & linea
                            Case 4
                                linea = "cuarenta " & linea
                            Case 5
                                linea = "cincuenta " & linea
                            Case 6
                                linea = "sesenta " & linea
                            Case 7
                                linea = "setenta " & linea
                            Case 8
                                linea = "ochenta " & linea
                            Case 9
                                linea = "noventa " & linea
                        End Select
                End Select
                ' Removes the "y " left by a unit with no tens word, so 05 reads "cinco" rather
                ' than "y cinco".
                If Left(linea, 1) = "y" Then linea = Right(linea, Len(linea) - 2)

                z = CType((Mid(valor, t, 1)), Integer)
                Select Case z
                    Case 0
                    Case 1
                        ' Exactly 100 reads "cien"; 101 to 199 read "ciento" followed by the rest.
                        If CType(Mid(valor, t + 1, 2), Integer) = 0 Then
                            linea = "cien " & linea
                        Else
                            linea = "ciento " & linea
                        End If
                    Case 2
                        ' The $ in each hundreds word becomes o or a further down, giving
                        ' doscientos or doscientas.
                        linea = "doscient$s " & linea
                    Case 3
                        linea = "trescient$s " & linea
                    Case 4
                        linea = "cuatrocient$s " & linea
                    Case 5
                        linea = "quinient$s " & linea
                    Case 6
                        linea = "seiscient$s " & linea
                    Case 7
                        linea = "setecient$s " & linea
                    Case 8
                        linea = "ochocient$s " & linea
                    Case 9
                        linea = "novecient$s " & linea
                End Select

            End If
            If Left(linea, 1) = "y" Then linea = Right(linea, Len(linea) - 2)
            ' The scale word of the next group up is prepended at the end of the lower group's
            ' pass, before that group adds its own words. "millón" or "millones" goes in while
            ' finishing the thousands pass, and "mil" while finishing the units pass. No scale
            ' word is added when the higher group is zero.
            If t = 4 Then
                If CInt(Left(valor, 3)) = 1 Then
                    linea = "millón " & linea
                ElseIf CInt(Left(valor, 3)) <> 0 Then
                    linea = "millones " & linea
                End If
            ElseIf t = 7 Then
                If CType(Mid(valor, 4, 3), Integer) = 1 Then
                    linea = "mil " & linea
                ElseIf CType(Mid(valor, 4, 3), Integer) <> 0 Then
                    linea = "mil " & linea
                End If
            End If
            ' Set before the millions pass, so hundreds there end in -os and a unit of 1 reads
            ' "un". Only the local ByVal copy changes.
            If t = 1 Then
                masculino = True
            End If
            ' Resolves every $ still in linea to o or a according to masculino. The lower groups'
            ' placeholders were resolved on their own passes, so only this group's remain.
            j = 1
            Do While j <> 0
                j = InStr(linea, "$")
                If j <> 0 Then
                    masc = Left(linea, (j - 1))
                    fem = Right(linea, Len(linea) - j)

                    If masculino Then linea = masc & "o" & fem Else linea = masc & "a" & fem
                End If
            Loop
        Next t
        ' A thousands group of exactly one reads "mil" rather than "un mil" or "una mil"; the cut
        ' removes "un " (3 characters) or "una " (4 characters).
        If Left(linea, 7) = "un mil " Then
            linea = Right(linea, Len(linea) - 3)
        ElseIf Left(linea, 8) = "una mil " Then
            linea = Right(linea, Len(linea) - 4)
        End If
        ' Capitalises the first letter; Trim removes the trailing space that every prepend leaves.
        NumberToString = Trim(UCase(Left(linea, 1)) &
          Right(linea, Len(linea) - 1))

    End Function
    ''' <summary>
    ''' Spells a number as the integer part and medida1, then "con", then the decimals and medida2.
    ''' The number is rounded to Decimales digits, which are read as a whole number. Example:
    ''' 12.5 with 2 decimals, "euros" and "céntimos" gives "Doce euros con cincuenta céntimos". A
    ''' number whose text has no decimal mark gives only the integer part and medida1.
    ''' </summary>
    Public Function CNtoL(ByVal number As Double,
                            ByVal Decimales As Integer,
                               ByVal masculino As Boolean,
                                     ByVal medida1 As String,
                                        ByVal medida2 As String) As String
        Dim formato As String
        ' CType produces text in the current culture, so the decimal mark may be a dot or a comma
        ' and both are tried. A whole number shows neither and takes the Else branch.
        Dim strDato As String = CType(number, String)
        Dim strParteEntera, strParteDecimal As String
        Dim j As Integer = 0
        j = InStr(strDato, ".")
        If j = 0 Then
            j = InStr(strDato, ",")
        End If
        If j <> 0 Then
            ' Format with "0." plus Decimales zeros rounds to that many digits, so Len minus
            ' Decimales is the position of the decimal mark. Example with 2 decimals: 12.5 becomes
            ' "12,50" (5 characters), so j = 3, the integer part is "12" and the decimal part is
            ' "50". 12.999 rounds to "13,00", giving thirteen with "cero".
            formato = "0." & StrDup(Decimales, "0")
            strDato = Format(number, formato)
            j = Len(strDato) - Decimales
            strParteEntera = Left(strDato, (j - 1))
            strParteDecimal = Right(strDato, strDato.Length - j)
            strParteDecimal = Left(strParteDecimal, Decimales)

            Do While Len(strParteDecimal) < Decimales
                strParteDecimal = strParteDecimal & "0"
            Loop
            strParteEntera = NumberToString(ValCDbl(strParteEntera), masculino)
            If medida1 <> "" Then
                strParteEntera = strParteEntera & " " & medida1
            End If
            ' The decimal digits are spelt as a whole number and lower-cased because they follow
            ' "con": "05" reads "cinco" and "00" reads "cero".
            strParteDecimal = NumberToString(ValCDbl(strParteDecimal), masculino)
            strParteDecimal = LCase(strParteDecimal)
            If medida2 <> "" Then
                strParteDecimal = strParteDecimal & " " & medida2
            End If
            strDato = strParteEntera & " con " & strParteDecimal
            CNtoL = strDato
        Else
            strDato = NumberToString(number, masculino)
            If medida1 <> "" Then
                strDato = strDato & " " & medida1
            End If
            CNtoL = strDato
        End If
    End Function
    Public Sub Mensaje(ByVal Visible As Boolean)
        If Visible = True Then
            frmFraMensaje.Show()
        Else
            frmFraMensaje.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens the database file named by strArchivo and loads the records the rest of the program
    ''' treats as fixed: the company in regEmp, the Exento VAT in regIvadef, the whole VAT list in
    ''' LIva, the Contado form of payment in regFPdef, the TEXT family in regFamdef and the TEXTO
    ''' product in regProddef. Each lookup runs in its own Try and inserts a default row when none
    ''' is found. A failure in one lookup leaves that record as it was and moves on to the next. The
    ''' connection is closed at the end.
    ''' </summary>
    Public Sub AbrirBaseDatos()
        Dim DA As OleDbDataAdapter   ' Objeto Adaptador
        Dim CB As OleDbCommandBuilder
        Dim DS As DataSet            ' Objeto DataSet
        Dim MsgInf As String
        Dim Filas As DataRowCollection
        Dim Fila As DataRow
        Dim linea As Integer

        Try
            ' The Jet 4.0 OLE DB provider opens the file named in strArchivo.
            strConexion = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
               "Data Source=" & strArchivo & ";"

            ConexionConBD = Nothing

            ' Se crea una nueva conexión OleDb y se apunta a la base de datos.
            ConexionConBD = New OleDbConnection(strConexion)
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()

            DS = New DataSet
            Try
                ' Se instancia un nuevo Adaptador para traer la información de la tabla Empresa
                ' a partir de un comando SQL
                Dim Tabla As String = "SELECT * FROM Empresa"
                DA = New OleDbDataAdapter(Tabla, ConexionConBD)
                ' The command builder derives insert, update and delete statements from the SELECT
                ' and the table's key. DA.Update needs those statements to save a seeded row.
                ' FillSchema with AddWithKey brings the same key into the DataTable.
                CB = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = CB.GetUpdateCommand
                DA.InsertCommand = CB.GetInsertCommand
                DA.DeleteCommand = CB.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Empresa")
                DA.Fill(DS, "Empresa")
                ' A file with no company gets a placeholder row, so that Rows(0) below exists.
                If DS.Tables.Item("Empresa").Rows.Count = 0 Then
                    Dim filEmp As DataRow
                    filEmp = DS.Tables.Item("Empresa").NewRow()
                    With filEmp
                        .Item("Nombre") = "Empresa Ejemplo"
                        .Item("Direccion") = "Avda. de La Rioja, s/n"
                        .Item("CodPostal") = "26004"
                        .Item("Poblacion") = "LOGROÑO"
                        .Item("Provincia") = "LA RIOJA"
                        .Item("NIF") = "72777888R"
                        .Item("Telefono1") = "941 111 222"
                        .Item("Telefono2") = "941 222 333"
                        .Item("WWW") = "Empresa.com"
                        .Item("Email") = "info@empresa.como"
                        .Item("Banco") = "IBERCAJA"
                        .Item("BIC") = "CAZR3489XXX"
                        .Item("IBAN") = "ES0120855754010123456789"
                    End With
                    DS.Tables("Empresa").Rows.Add(filEmp)
                    ' After saving, the rows are cleared and read again so the loaded row carries
                    ' the Emp_Id the database assigned; the row added locally does not have it.
                    ' The other seeding blocks below follow the same pattern.
                    DA.Update(DS, "Empresa")
                    DS.Tables("Empresa").Rows.Clear()
                    DA.Fill(DS, "Empresa")
                    filEmp = Nothing
                End If
                ' Se asigna la fila que deseamos leer al Objeto DataRow; 
                ' para este DataSet s’olo existe una fila con lo cual se requiere levantar ese ‘recordset’
                Dim filaEmp As DataRow = DS.Tables("Empresa").Rows(0)
                With regEmp
                    .Emp_Id = filaEmp("Emp_Id")
                    .Nombre = filaEmp("Nombre")
                    .Direccion = filaEmp("Direccion")
                    .CodPostal = filaEmp("CodPostal")
                    .Poblacion = filaEmp("Poblacion")
                    .Provincia = filaEmp("Provincia")
                    .NIF = filaEmp("NIF")
                    .Telefono1 = filaEmp("Telefono1")
                    .Telefono2 = filaEmp("Telefono2")
                    .WWW = filaEmp("WWW")
                    .Email = filaEmp("Email")
                    .Banco = filaEmp("Banco")
                    .BIC = filaEmp("BIC")
                    .IBAN = filaEmp("IBAN")
                End With

                filaEmp = Nothing
            Catch ex As Exception
            End Try

            Try
                ' se limpia el DataSet, se destruye el Adaptador y se destruye el objeto de CommandBuilder
                DS.Tables.Clear()
                DA.Dispose()
                CB.Dispose()
            Catch ex As Exception
            End Try

            Try
                ' Se instancia un nuevo Adaptador para traer la información de la tabla Iva
                ' a partir de un comando SQL
                Dim Tabla As String = "SELECT * FROM Iva WHERE Nombre = 'Exento'"
                ' The default VAT is found by name; if several rows share the name, the first one
                ' returned is used.
                DA = New OleDbDataAdapter(Tabla, ConexionConBD)
                CB = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = CB.GetUpdateCommand
                DA.InsertCommand = CB.GetInsertCommand
                DA.DeleteCommand = CB.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Iva")
                DA.Fill(DS, "Iva")
                If DS.Tables.Item("Iva").Rows.Count = 0 Then
                    Dim filIva As DataRow
                    filIva = DS.Tables.Item("Iva").NewRow()
                    With filIva
                        .Item("Nombre") = "Exento"
                        .Item("Iva") = 0
                        .Item("Rec") = 0
                    End With
                    DS.Tables("Iva").Rows.Add(filIva)
                    DA.Update(DS, "Iva")
                    DS.Tables("Iva").Rows.Clear()
                    DA.Fill(DS, "Iva")
                    filIva = Nothing
                End If
                ' Se asigna la fila que deseamos leer al Objeto DataRow; 
                ' para este DataSet s’olo existe una fila con lo cual se requiere levantar ese ‘recordset’
                Dim filaIva As DataRow = DS.Tables("Iva").Rows(0)
                With regIvadef
                    .Iva_Id = filaIva("Iva_Id")
                    .Nombre = filaIva("Nombre")
                    .Iva = filaIva("iva")
                    .Rec = filaIva("rec")
                End With

                filaIva = Nothing
            Catch ex As Exception
            End Try

            Try
                ' se limpia el DataSet, se destruye el Adaptador y se destruye el objeto de CommandBuilder
                DS.Tables.Clear()
                DA.Dispose()
                CB.Dispose()
            Catch ex As Exception
            End Try

            Try
                ' Se instancia un nuevo Adaptador para traer la información de la tabla Iva
                ' a partir de un comando SQL
                Dim Tabla As String = "SELECT * FROM Iva"
                ' Every VAT row is loaded, with no ORDER BY, into LIva. The invoicing routines
                ' loop up to UBound(LIva), so they depend on this block having run.
                DA = New OleDbDataAdapter(Tabla, ConexionConBD)
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Iva")
                DA.Fill(DS, "IVA")

                ' Se asigna la fila que deseamos leer al Objeto DataRow; 
                Filas = DS.Tables("IVA").Rows()
                linea = 0
                ' ReDim sizes the array to the row count; with no rows Filas.Count - 1 is -1,
                ' which gives an empty array.
                ReDim LIva(Filas.Count - 1)
                For Each Fila In Filas
                    LIva(linea).Iva_Id = Fila("Iva_Id")
                    LIva(linea).Nombre = Fila("Nombre")
                    LIva(linea).Iva = Fila("iva")
                    LIva(linea).Rec = Fila("rec")
                    linea = linea + 1
                Next Fila
            Catch ex As Exception
            End Try

            Try
                ' se limpia el DataSet, se destruye el Adaptador
                DS.Tables.Clear()
                DA.Dispose()
            Catch ex As Exception
            End Try

            Try
                ' Se instancia un nuevo Adaptador para traer la información de la tabla FP
                ' a partir de un comando SQL
                Dim Tabla As String = "SELECT * FROM FP WHERE Nombre = 'Contado'"
                ' The default form of payment is seeded as a single plazo with no delay. DM is the
                ' DateAdd interval that the receipt loops apply to PDias and MDias.
                DA = New OleDbDataAdapter(Tabla, ConexionConBD)
                CB = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = CB.GetUpdateCommand
                DA.InsertCommand = CB.GetInsertCommand
                DA.DeleteCommand = CB.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "FP")
                DA.Fill(DS, "FP")
                If DS.Tables.Item("FP").Rows.Count = 0 Then
                    Dim filFP As DataRow
                    filFP = DS.Tables.Item("FP").NewRow()
                    With filFP
                        .Item("Nombre") = "Contado"
                        .Item("Plazos") = 1
                        .Item("PDias") = 0
                        .Item("MDias") = 0
                        .Item("DM") = "D"
                    End With
                    DS.Tables("FP").Rows.Add(filFP)
                    DA.Update(DS, "FP")
                    DS.Tables("FP").Rows.Clear()
                    DA.Fill(DS, "FP")
                    filFP = Nothing
                End If

                ' Se asigna la fila que deseamos leer al Objeto DataRow; 
                ' para este DataSet s’olo existe una fila con lo cual se requiere levantar ese ‘recordset’
                Dim filaFP As DataRow = DS.Tables("FP").Rows(0)
                With regFPdef
                    .FP_Id = filaFP("FP_Id")
                    .Nombre = filaFP("Nombre")
                    .Plazos = filaFP("Plazos")
                    .PDias = filaFP("PDias")
                    .MDias = filaFP("MDias")
                    .DM = filaFP("DM")
                End With

                filaFP = Nothing
            Catch ex As Exception
            End Try

            Try
                ' se limpia el DataSet, se destruye el Adaptador y se destruye el objeto de CommandBuilder
                DS.Tables.Clear()
                DA.Dispose()
                CB.Dispose()
            Catch ex As Exception
            End Try

            Try
                ' Se instancia un nuevo Adaptador para traer la información de la tabla Familias
                ' a partir de un comando SQL
                Dim Tabla As String = "SELECT * FROM Familias WHERE Nombre = 'TEXT'"
                DA = New OleDbDataAdapter(Tabla, ConexionConBD)
                CB = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = CB.GetUpdateCommand
                DA.InsertCommand = CB.GetInsertCommand
                DA.DeleteCommand = CB.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Familias")
                DA.Fill(DS, "Familias")
                If DS.Tables.Item("Familias").Rows.Count = 0 Then
                    Dim filFam As DataRow
                    filFam = DS.Tables.Item("Familias").NewRow()
                    filFam.Item("Nombre") = "TEXT"
                    ' Nemo takes the first two letters of the name, which gives "TE".
                    filFam.Item("Nemo") = Microsoft.VisualBasic.Left(filFam.Item("Nombre"), 2)
                    DS.Tables("Familias").Rows.Add(filFam)
                    DA.Update(DS, "Familias")
                    DS.Tables("Familias").Rows.Clear()
                    DA.Fill(DS, "Familias")
                    filFam = Nothing
                End If
                ' Se asigna la fila que deseamos leer al Objeto DataRow; 
                Dim filaFam As DataRow = DS.Tables("Familias").Rows(0)
                With regFamdef
                    .Fam_Id = filaFam("Fam_Id")
                    .Nombre = filaFam("Nombre")
                End With

                filaFam = Nothing
            Catch ex As Exception
            End Try

            Try
                ' se limpia el DataSet, se destruye el Adaptador y se destruye el objeto de CommandBuilder
                DS.Tables.Clear()
                DA.Dispose()
                CB.Dispose()
            Catch ex As Exception
            End Try

            Try
                ' Se instancia un nuevo Adaptador para traer la información de la tabla Productos
                ' a partir de un comando SQL
                Dim Tabla As String = "SELECT * FROM Productos WHERE Nombre = 'TEXTO'"
                DA = New OleDbDataAdapter(Tabla, ConexionConBD)
                CB = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = CB.GetUpdateCommand
                DA.InsertCommand = CB.GetInsertCommand
                DA.DeleteCommand = CB.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Productos")
                DA.Fill(DS, "Productos")
                ' The product is seeded with the ids just read into regFamdef and regIvadef, so
                ' those blocks must run before this one. If either of them failed, its record
                ' keeps whatever value it held before.
                If DS.Tables.Item("Productos").Rows.Count = 0 Then
                    Dim filProd As DataRow
                    filProd = DS.Tables.Item("Productos").NewRow()
                    With filProd
                        .Item("Codigo") = "TXT000000"
                        .Item("Fam_Id") = regFamdef.Fam_Id
                        .Item("Nombre") = "TEXTO"
                        .Item("Unidades") = 0
                        .Item("Precio") = 0
                        .Item("Dto") = 0
                        .Item("Iva_Id") = regIvadef.Iva_Id
                    End With
                    DS.Tables("Productos").Rows.Add(filProd)
                    DA.Update(DS, "Productos")
                    DS.Tables("Productos").Rows.Clear()
                    DA.Fill(DS, "Productos")
                    filProd = Nothing
                End If

                ' Se asigna la fila que deseamos leer al Objeto DataRow; 
                ' para este DataSet s’olo existe una fila con lo cual se requiere levantar ese ‘recordset’
                Dim filaProd As DataRow = DS.Tables("Productos").Rows(0)
                With regProddef
                    .Prod_Id = filaProd("Prod_Id")
                    .Codigo = filaProd("Codigo")
                    .Fam_Id = filaProd("Fam_Id")
                    .Nombre = filaProd("Nombre")
                    .Unidades = filaProd("Unidades")
                    .Precio = CType(filaProd("Precio"), Double)
                    .Dto = filaProd("Dto")
                    .Iva_Id = filaProd("Iva_Id")
                End With

                filaProd = Nothing
            Catch ex As Exception
            End Try

            Try
                ' se limpia el DataSet, se destruye el Adaptador y se destruye el objeto de CommandBuilder
                DS.Tables.Clear()
                DA.Dispose()
                CB.Dispose()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgInf = "¡ ERROR !" & vbCrLf & vbCrLf
            MsgInf = MsgInf & "Se ha producido un error al abrir la Base de Datos" & vbCrLf & vbCrLf
            MsgInf = MsgInf & "Puede que los Datos contengan errores."
            MsgBox(MsgInf, MsgBoxStyle.OkOnly, "")
        End Try
        ' The connection is closed even after an error; the invoicing routines reopen it when they
        ' need it.
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        Try
            ' se limpia el DataSet
            DS.Dispose()
        Catch ex As Exception
        End Try
        ' The title reads regEmp, so if the company load failed it shows whatever regEmp held
        ' before.
        MDIFra.Text = "Facturas. - (" & strArchivoName & ") " & regEmp.Nombre
    End Sub

    ''' <summary>
    ''' Attaches delivery note numAlbaran to an invoice and brings that invoice up to date. The
    ''' invoice used is the one the note already points to through FraNum; failing that, the number
    ''' passed in numFactura, created if it does not exist; failing that, a new invoice after the
    ''' highest number. numFactura returns the number used. The note's lines then join the invoice,
    ''' every line is renumbered and the totals are recomputed, and with modifVtos the receipts are
    ''' rebuilt. A failed check shows a message and stops, but steps already saved stay saved.
    ''' </summary>
    Public Sub FacturarAlbaran(ByRef numAlbaran As Long,
                                ByRef numFactura As Long,
                                 ByVal tipoFecha As FechaFra,
                                  ByVal FechaFactura As Date,
                                   ByVal insertTextCli As Boolean,
                                    ByVal insertTextCamp As Boolean,
                                     ByVal modifVtos As Boolean,
                                      ByVal insertObs As Boolean)
        Dim DS As DataSet           ' Objeto DataSet
        Dim cmdBuilder, CB As OleDbCommandBuilder
        Dim d As OleDbCommand
        Dim DA, DAd, DACDFra, DAFP, DAR As OleDbDataAdapter   ' Objeto Adaptador
        Dim DR As DataRow
        Dim numUltFra, numfra As Long
        ' Local records that hide the module-level regAlb and regFra.
        Dim regAlb As datAlb
        Dim regFra As datFra
        Dim totbase, totcuota, totimporte As Double
        Dim Cont As Integer
        Dim fechaAux As Date
        Dim baseimp, cuotaiva, cuotarec, importe As Double
        Dim idIva As Integer
        Dim regFP As datFP
        Dim lineafra As Integer
        Dim Encontrado, NuevaFra As Boolean
        Dim strSQL, strDato, strConcep As String
        Dim dblDato As Double
        Dim Plazos, numActl, NumPla As Integer
        Dim totImporteRec As Double

        Try
            DS = New DataSet

            ' Abrimos Albaran
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            strDato = "SELECT * FROM Albaranes WHERE Numero = " & numAlbaran
            DA = New OleDbDataAdapter(strDato, ConexionConBD)
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Albaranes")
            DA.Fill(DS, "Albaranes")
            If DS.Tables.Item("Albaranes").Rows.Count = 0 Then
                MsgBox("El Albaran no existe", MsgBoxStyle.OkOnly, "")
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
                GoTo Salir
            End If
            ' The note's FP_Id, RIva_Id and FraNum must not be null: these assignments would
            ' throw, and the outer Catch would end the routine.
            DR = DS.Tables("Albaranes").Rows(0)
            With regAlb
                .Alb_Id = DR("Alb_Id")
                .numero = DR("Numero")
                .fecha = DR("Fecha")
                .Cl_Id = DR("Cl_Id")
                .ObservAlb = ValString(DR("ObservAlb"), 0, "")
                .ObservAlbImpr = ValString(DR("ObservAlbImpr"), 0, "")
                .ObservFra = ValString(DR("ObservFra"), 0, "")
                .FP_Id = DR("FP_Id")
                .RIva_Id = DR("RIva_Id")
                .FraNum = DR("FraNum")
            End With
            DR = Nothing
            ' Encontrado True means the note is on no invoice yet, so it will get a heading line.
            ' A note that is already invoiced keeps its invoice and gets no new heading line.
            Encontrado = True
            If regAlb.FraNum > 0 Then
                numfra = regAlb.FraNum
                Encontrado = False
            End If

            Try
                ' se limpia el DataSet, se destruye el Adaptador
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            ' Path for a note that is already invoiced: reload that invoice, check the client and
            ' possibly move the invoice date forward.
            If numfra > 0 Then
                strDato = "SELECT * FROM Facturas WHERE Numero = " & numfra
                DA = New OleDbDataAdapter(strDato, ConexionConBD)
                cmdBuilder = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = cmdBuilder.GetUpdateCommand
                DA.InsertCommand = cmdBuilder.GetInsertCommand
                DA.DeleteCommand = cmdBuilder.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Facturas")
                DA.Fill(DS, "Facturas")
                If DS.Tables.Item("Facturas").Rows.Count = 0 Then
                    strDato = "El Albaran " & numAlbaran & vbCr
                    strDato = strDato & " está facturado a la factura " & numfra & vbCr
                    strDato = strDato & "Error : La Factura no se encuentra."
                    MsgBox(strDato, MsgBoxStyle.OkOnly, "")
                    cmdBuilder.Dispose()
                    DA.Dispose()
                    If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
                    GoTo Salir
                End If
                DR = DS.Tables("Facturas").Rows(0)
                With regFra
                    .Fra_Id = DR("Fra_Id")
                    .numero = numfra
                    regAlb.FraNum = numfra
                    .fecha = DR("Fecha")
                    .FP_Id = DR("FP_Id")
                    .Cl_Id = DR("Cl_Id")
                    .RIva_Id = DR("RIva_Id")
                End With
                DR = Nothing
                ' A note can only go on an invoice for the same client. On a mismatch nothing has
                ' been saved yet.
                If regFra.Cl_Id <> regAlb.Cl_Id Then
                    MsgBox("Error : El Cliente del Albaran y la Factura no coinciden", MsgBoxStyle.OkOnly, "")
                    GoTo Salir
                End If
                ' A later note date moves the invoice date forward only while it stays before the
                ' next-numbered invoice, and is saved to the header. Otherwise the routine stops.
                ' With no later invoice the note date is taken.
                If regAlb.fecha > regFra.fecha Then
                    ' TOP 1 ordered by Numero takes the date of the next-numbered invoice, not the
                    ' earliest date among later invoices.
                    strDato = "SELECT TOP 1 Fecha FROM Facturas" _
                              & " WHERE Numero > " & numfra _
                              & " ORDER BY Numero"
                    DAd = New OleDbDataAdapter(strDato, ConexionConBD)
                    DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    DAd.FillSchema(DS, SchemaType.Source, "Fecha")
                    DAd.Fill(DS, "Fecha")
                    If DS.Tables.Item("Fecha").Rows.Count = 0 Then
                        regFra.fecha = regAlb.fecha
                    Else
                        fechaAux = DS.Tables("Fecha").Rows(0)("Fecha")
                        If regAlb.fecha < fechaAux Then
                            regFra.fecha = regAlb.fecha
                        Else
                            strDato = "Error : Albaran " & numAlbaran & vbCr
                            strDato = strDato & "La fecha es posterior a la fecha de la factura siguiente." & vbCr
                            MsgBox(strDato, MsgBoxStyle.OkOnly, "")
                            GoTo Salir
                        End If
                    End If
                    DAd.Dispose()
                    DS.Tables("Facturas").Rows(0)("Fecha") = regFra.fecha
                    DA.Update(DS, "Facturas")
                End If
                Try
                    ' se limpia el DataSet, se destruye el Adaptador
                    cmdBuilder.Dispose()
                    DA.Dispose()
                    If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
                    If Not IsNothing(DS.Tables("Fecha")) Then DS.Tables.Remove("Fecha")
                Catch ex As Exception
                End Try
            End If

            ' Path for a caller-chosen number with a note not yet invoiced: create that invoice if
            ' it does not exist, otherwise join it.
            If numfra = 0 And numFactura > 0 Then
                strDato = "SELECT * FROM Facturas WHERE Numero = " & numFactura
                DA = New OleDbDataAdapter(strDato, ConexionConBD)
                cmdBuilder = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = cmdBuilder.GetUpdateCommand
                DA.InsertCommand = cmdBuilder.GetInsertCommand
                DA.DeleteCommand = cmdBuilder.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Facturas")
                DA.Fill(DS, "Facturas")
                If DS.Tables.Item("Facturas").Rows.Count = 0 Then
                    numfra = numFactura
                    With regFra
                        .numero = numFactura
                        .fecha = regAlb.fecha
                        .FP_Id = regAlb.FP_Id
                        .Cl_Id = regAlb.Cl_Id
                        .RIva_Id = regAlb.RIva_Id
                    End With
                    ' The new invoice's date depends on tipoFecha: FechaAlbaran takes the note's
                    ' date; FechaIntro takes the later of the note date and FechaFactura; any
                    ' other value takes the later of the note date and the newest invoice date.
                    ' With no invoices, Max(Fecha) is DBNull, the cast throws and the note date is
                    ' used.
                    If tipoFecha = FechaFra.FechaAlbaran Then
                        regFra.fecha = regAlb.fecha
                    ElseIf tipoFecha = FechaFra.FechaIntro Then
                        If regAlb.fecha > FechaFactura Then
                            regFra.fecha = regAlb.fecha
                        Else
                            regFra.fecha = FechaFactura
                        End If
                    Else
                        strSQL = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
                        d = New OleDbCommand(strSQL, ConexionConBD)
                        Try
                            fechaAux = d.ExecuteScalar()
                            If regAlb.fecha > fechaAux Then
                                regFra.fecha = regAlb.fecha
                            Else
                                regFra.fecha = fechaAux
                            End If
                        Catch ex As Exception
                            regFra.fecha = regAlb.fecha
                        End Try
                        d.Dispose()
                    End If
                    'Buscamos la fecha de la factura siguiente, para comprobar que la fecha de la factura no es mayor
                    strSQL = "SELECT Min(Fecha) AS MaxFecha FROM Facturas" _
                             & " WHERE Numero > " & numfra
                    ' The date must not pass the earliest date among higher-numbered invoices.
                    ' With none, the DBNull cast throws, the empty Catch is taken and the check is
                    ' skipped.
                    d = New OleDbCommand(strSQL, ConexionConBD)
                    Try
                        fechaAux = d.ExecuteScalar()
                        ' A refused date stops the routine before the invoice row is inserted, so
                        ' nothing has been saved.
                        If regFra.fecha > fechaAux Then
                            strDato = "Error : Albaran " & numAlbaran & vbCr
                            strDato = strDato & "La fecha es posterior a la fecha de la siguiente factura." & vbCr
                            MsgBox(strDato, MsgBoxStyle.OkOnly, "")
                            DS.Tables.Clear()
                            GoTo Salir
                        End If

                    Catch ex As Exception
                    End Try
                    'buscamos la fecha de la factura anterior
                    d.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas" _
                                     & " WHERE Numero < " & numfra
                    ' The date is then raised to the newest date among lower-numbered invoices, so
                    ' dates never go backwards as numbers rise. Example: earlier invoices reach
                    ' date D and the next-numbered one is at D+5; a proposed D-2 becomes D, and a
                    ' proposed D+7 was already refused above.
                    Try
                        fechaAux = d.ExecuteScalar()
                        If regFra.fecha < fechaAux Then
                            regFra.fecha = fechaAux
                        End If

                    Catch ex As Exception
                    End Try
                    d.Dispose()
                    DR = DS.Tables("Facturas").NewRow
                    DR("Numero") = regFra.numero
                    DR("Fecha") = regFra.fecha
                    DR("Cl_Id") = regFra.Cl_Id
                    DR("FP_Id") = regFra.FP_Id
                    DR("RIva_Id") = regFra.RIva_Id
                    If insertObs Then
                        DR("ObservFraImpr") = regAlb.ObservFra
                    End If
                    DS.Tables("Facturas").Rows.Add(DR)
                    DA.Update(DS, "Facturas")
                    DR = Nothing
                    ' Fra_Id is generated by the database, so it is read back by invoice number;
                    ' this relies on Numero being unique in Facturas.
                    strSQL = "SELECT Fra_Id FROM Facturas" _
                                & " WHERE Numero = " & numfra
                    d = New OleDbCommand(strSQL, ConexionConBD)
                    regFra.Fra_Id = d.ExecuteScalar()
                    d.Dispose()
                    ' NuevaFra enables the template lines further down; only invoices created
                    ' during this call get them.
                    NuevaFra = True
                Else
                    numfra = numFactura
                    regFra.numero = numFactura
                    DR = DS.Tables("Facturas").Rows(0)
                    regFra.Fra_Id = DR("Fra_Id")
                    regAlb.FraNum = numfra
                    regFra.fecha = DR("Fecha")
                    regFra.FP_Id = DR("FP_Id")
                    regFra.Cl_Id = DR("Cl_Id")
                    regFra.RIva_Id = DR("RIva_Id")
                    DR = Nothing
                    ' On a client mismatch both the invoice and the note are still unchanged.
                    If regFra.Cl_Id <> regAlb.Cl_Id Then
                        MsgBox("Error : El Cliente del Albaran y la Factura no coinciden", MsgBoxStyle.OkOnly, "")
                        GoTo Salir
                    End If
                    ' Joining an existing invoice: a later note date moves the invoice date
                    ' forward only up to the earliest date among later-numbered invoices, with
                    ' equal dates allowed here. With no later invoice, the DBNull cast throws and
                    ' the note date is taken.
                    If regAlb.fecha > regFra.fecha Then
                        strSQL = "SELECT Min(Fecha) AS MaxFecha FROM Facturas" _
                                 & " WHERE Numero > " & numfra
                        d = New OleDbCommand(strSQL, ConexionConBD)
                        Try
                            fechaAux = d.ExecuteScalar()
                            If regAlb.fecha <= fechaAux Then
                                regFra.fecha = regAlb.fecha
                            Else
                                strDato = "Error : Albaran " & numAlbaran & vbCr
                                strDato = strDato & "La fecha es posterior a la fecha de la siguiente factura." & vbCr
                                MsgBox(strDato, MsgBoxStyle.OkOnly, "")
                                DS.Tables.Clear()
                                GoTo Salir
                            End If

                        Catch ex As Exception
                            regFra.fecha = regAlb.fecha
                        End Try
                        d.Dispose()
                        DS.Tables("Facturas").Rows(0)("Fecha") = regFra.fecha
                        DA.Update(DS, "Facturas")
                    End If
                End If
                Try
                    ' se limpia el DataSet, se destruye el Adaptador 
                    cmdBuilder.Dispose()
                    DA.Dispose()
                    DS.Tables.Clear()
                Catch ex As Exception
                End Try

            End If

            ' The rows are counted first because Max over an empty table returns DBNull, which
            ' cannot be stored in the Long and Date variables.
            If numfra = 0 Then
                strSQL = "SELECT count(Fra_Id) AS MaxNumero FROM Facturas"
                d = New OleDbCommand(strSQL, ConexionConBD)
                Cont = ValCDbl(d.ExecuteScalar())
                If Cont > 0 Then
                    d.CommandText = "SELECT Max(Numero) AS MaxNumero FROM Facturas"
                    numUltFra = d.ExecuteScalar()
                    d.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
                    fechaAux = d.ExecuteScalar()
                    d.Dispose()
                Else
                    numUltFra = 0
                    ' With no invoices, the date floor is the first day of the current year and
                    ' the new invoice gets number 1.
                    fechaAux = CDate("01/01/" & Now.Year.ToString)
                End If
                ' The new invoice takes the number after the highest one.
                numfra = numUltFra + 1
                ' Every choice is raised to the newest existing invoice date, keeping dates in
                ' step with numbers. The FechaIntro branch compares FechaFactura with that date,
                ' not the note date.
                If tipoFecha = FechaFra.FechaAlbaran Then
                    If regAlb.fecha > fechaAux Then
                        regFra.fecha = regAlb.fecha
                    Else
                        regFra.fecha = fechaAux
                    End If
                ElseIf tipoFecha = FechaFra.FechaIntro Then
                    If FechaFactura > fechaAux Then
                        regFra.fecha = FechaFactura
                    Else
                        regFra.fecha = fechaAux
                    End If
                Else
                    If regAlb.fecha > fechaAux Then
                        regFra.fecha = regAlb.fecha
                    Else
                        regFra.fecha = fechaAux
                    End If
                End If
                With regFra
                    .numero = numfra
                    .Cl_Id = regAlb.Cl_Id
                    .FP_Id = regAlb.FP_Id
                    .RIva_Id = regAlb.RIva_Id
                End With
                strSQL = "SELECT * FROM Facturas" _
                         & " WHERE Fra_Id = 0"
                ' Fra_Id = 0 is used only to get the schema and generated commands for the insert;
                ' the adapter then holds just the new row.
                DA = New OleDbDataAdapter(strSQL, ConexionConBD)
                cmdBuilder = New OleDbCommandBuilder(DA)
                DA.UpdateCommand = cmdBuilder.GetUpdateCommand
                DA.InsertCommand = cmdBuilder.GetInsertCommand
                DA.DeleteCommand = cmdBuilder.GetDeleteCommand
                DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DA.FillSchema(DS, SchemaType.Source, "Facturas")
                DA.Fill(DS, "Facturas")
                DR = DS.Tables("Facturas").NewRow
                DR("Numero") = regFra.numero
                DR("Fecha") = regFra.fecha
                DR("Cl_Id") = regFra.Cl_Id
                DR("FP_Id") = regFra.FP_Id
                DR("RIva_Id") = regFra.RIva_Id
                If insertObs Then
                    DR("ObservFraImpr") = regAlb.ObservFra
                End If
                DS.Tables("Facturas").Rows.Add(DR)
                DA.Update(DS, "Facturas")
                DR = Nothing
                strSQL = "SELECT Fra_Id FROM Facturas" _
                         & " WHERE Numero = " & numfra
                d = New OleDbCommand(strSQL, ConexionConBD)
                regFra.Fra_Id = d.ExecuteScalar()
                d.Dispose()
                NuevaFra = True
                Try
                    ' se limpia el DataSet, se destruye el Adaptador 
                    cmdBuilder.Dispose()
                    DA.Dispose()
                    If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
                Catch ex As Exception
                End Try

            End If

            ' Returned to the caller through the ByRef parameter.
            numFactura = numfra

            If Encontrado Then
                'Si el numero de factura existe insertamos una linea
                strSQL = "UPDATE Detalles SET LineaAlb = LineaAlb + 1 WHERE Alb_Id = " & regAlb.Alb_Id
                ' Shifts the note's lines down by one so that the heading line can take LineaAlb
                ' 1. The heading's Concepto, "Albaran <number> de <date>" with the date converted
                ' in the current culture, is matched exactly by QuitFacturarAlbaran to delete it.
                ' Both routines must therefore build this text the same way.
                d = New OleDbCommand(strSQL, ConexionConBD)
                d.ExecuteNonQuery()
                d.Dispose()
                strConcep = "Albaran " & regAlb.numero & " de " & regAlb.fecha
                strSQL = "SELECT * FROM Detalles" _
                         & " WHERE Alb_Id = " & regAlb.Alb_Id
                DAd = New OleDbDataAdapter(strSQL, ConexionConBD)
                cmdBuilder = New OleDbCommandBuilder(DAd)
                DAd.UpdateCommand = cmdBuilder.GetUpdateCommand
                DAd.InsertCommand = cmdBuilder.GetInsertCommand
                DAd.DeleteCommand = cmdBuilder.GetDeleteCommand
                DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DAd.FillSchema(DS, SchemaType.Source, "Detalles")
                DAd.Fill(DS, "Detalles")
                'InsertamosTex albaran
                DR = DS.Tables("Detalles").NewRow
                ' LineaFra 1 is only provisional; the renumbering passes below rewrite every line
                ' on the invoice.
                DR("LineaFra") = 1
                DR("LineaAlb") = 1
                DR("Doc") = "F"
                DR("Fam_Id") = regFamdef.Fam_Id
                DR("Prod_Id") = regProddef.Prod_Id
                DR("Concepto") = strConcep
                DR("Alb_Id") = regAlb.Alb_Id
                DR("Fra_Id") = regFra.Fra_Id
                ' No Importe is set, so ValCDbl reads it as 0 and the heading line adds nothing to
                ' the totals.
                DR("Iva_Id") = regIvadef.Iva_Id
                DS.Tables("Detalles").Rows.Add(DR)
                DAd.Update(DS, "Detalles")
                Try
                    DR = Nothing
                    cmdBuilder.Dispose()
                    DAd.Dispose()
                    If Not IsNothing(DS.Tables("Detalles")) Then DS.Tables.Remove("Detalles")
                Catch ex As Exception
                End Try
            End If

            'Facturamos Conceptos de Facturación Rápida
            If NuevaFra Then
                If insertTextCamp Then
                    'buscamos el numero de linea de la factura donde insertar los conceptos de facturación rápida
                    strSQL = "SELECT Max(LineaFra) AS MaxNumero FROM Detalles" _
                             & " WHERE Fra_Id = " & regFra.Fra_Id
                    d = New OleDbCommand(strSQL, ConexionConBD)
                    ' Template lines start at the invoice's highest LineaFra, which is 0 when the
                    ' invoice has no lines because ValCDbl turns DBNull into 0. The final
                    ' renumbering replaces these values anyway.
                    lineafra = ValCDbl(d.ExecuteScalar())
                    d.Dispose()

                    strSQL = "SELECT * FROM Detalles" _
                             & " WHERE Fra_Id = " & regFra.Fra_Id
                    DAd = New OleDbDataAdapter(strSQL, ConexionConBD)
                    cmdBuilder = New OleDbCommandBuilder(DAd)
                    DAd.UpdateCommand = cmdBuilder.GetUpdateCommand
                    DAd.InsertCommand = cmdBuilder.GetInsertCommand
                    DAd.DeleteCommand = cmdBuilder.GetDeleteCommand
                    DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    DAd.FillSchema(DS, SchemaType.Source, "Detalles")
                    DAd.Fill(DS, "Detalles")

                    strSQL = "SELECT * FROM CFra"
                    DA = New OleDbDataAdapter(strSQL, ConexionConBD)
                    DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    DA.FillSchema(DS, SchemaType.Source, "CFra")
                    DA.Fill(DS, "CFra")

                    strSQL = "SELECT * FROM CDFra WHERE CFra_Id = 0"
                    ' CFra_Id = 0 only sets up the CDFra schema; the SELECT text is replaced for
                    ' each template below.
                    DACDFra = New OleDbDataAdapter(strSQL, ConexionConBD)
                    DACDFra.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    DACDFra.FillSchema(DS, SchemaType.Source, "CDFra")
                    If DS.Tables("CFra").Rows.Count > 0 Then
                        For Each DRC As DataRow In DS.Tables("CFra").Rows
                            strDato = ValString(DRC("Doc"), 0, "")
                            ' Only templates whose Doc is F or T are copied. Their lines are added
                            ' in CDFra Linea order and saved after each template, so a failure
                            ' part way leaves the earlier templates' lines stored.
                            If strDato = "F" Or strDato = "T" Then
                                dblDato = DRC("CFra_Id")
                                DS.Tables("CDFra").Rows.Clear()
                                strSQL = "SELECT * FROM CDFra WHERE CFra_Id = " & dblDato & " ORDER BY Linea"
                                DACDFra.SelectCommand.CommandText = strSQL
                                DACDFra.Fill(DS, "CDFra")
                                If DS.Tables("CDFra").Rows.Count > 0 Then
                                    For Each DRD As DataRow In DS.Tables("CDFra").Rows
                                        DR = DS.Tables("Detalles").NewRow
                                        ' Template lines get no Alb_Id, so they count as the
                                        ' invoice's own lines in the second renumbering pass.
                                        DR("LineaAlb") = 0
                                        DR("LineaFra") = lineafra
                                        DR("Fam_Id") = DRD("Fam_Id")
                                        DR("Prod_Id") = DRD("Prod_Id")
                                        DR("Concepto") = DRD("Concepto")
                                        DR("Unidades") = DRD("Unidades")
                                        DR("Precio") = DRD("Precio")
                                        DR("Dto") = DRD("Dto")
                                        DR("Importe") = DRD("Importe")
                                        DR("Iva_Id") = DRD("Iva_Id")
                                        DR("Fra_Id") = regFra.Fra_Id
                                        DR("Doc") = "F"
                                        DS.Tables("Detalles").Rows.Add(DR)
                                        lineafra += 1
                                    Next DRD
                                    DAd.Update(DS, "Detalles")
                                End If
                            End If
                        Next DRC
                    End If
                    Try
                        ' se limpia el DataSet, se destruye el Adaptador 
                        DS.Tables.Clear()
                        DAd.Dispose()
                        DA.Dispose()
                        DACDFra.Dispose()
                    Catch ex As Exception
                    End Try
                End If
            End If

            'completamos el Albaran
            strSQL = "UPDATE Albaranes SET FraNum = " & numfra
            strSQL = strSQL & " WHERE Albaranes.Alb_Id = " & regAlb.Alb_Id
            ' After these two updates the note points to the invoice number, and all its lines,
            ' the heading included, point to the invoice's Fra_Id.
            d = New OleDbCommand(strSQL, ConexionConBD)
            d.ExecuteNonQuery()

            strSQL = "UPDATE Detalles SET Fra_Id =" & regFra.Fra_Id
            strSQL = strSQL & " WHERE Detalles.Alb_Id=" & regAlb.Alb_Id
            d.CommandText = strSQL
            d.ExecuteNonQuery()
            d.Dispose()

            ' First renumbering pass: lines that belong to notes, ordered by note number and then
            ' LineaAlb, get LineaFra 1, 2, 3 and so on. Lines with no note then continue the
            ' count. Example: note 5 with 3 lines, note 8 with 2 lines and two template lines get
            ' 1–3, 4–5 and then 6–7.
            strSQL = "SELECT * FROM Albaranes INNER JOIN Detalles"
            strSQL = strSQL & " ON Albaranes.Alb_Id = Detalles.Alb_Id"
            strSQL = strSQL & " WHERE Fra_Id = " & regFra.Fra_Id
            strSQL = strSQL & " AND Albaranes.Numero > 0"
            strSQL = strSQL & " ORDER BY Albaranes.Numero,Detalles.LineaAlb"
            DAd = New OleDbDataAdapter(strSQL, ConexionConBD)
            d = Nothing
            d = New OleDbCommand
            d.Connection = ConexionConBD
            ' A joined SELECT gives the command builder no single table to write to, so the update
            ' is written by hand. Its two parameters are bound to the LineaFra and Det_Id columns
            ' of each changed row.
            d.CommandText = "UPDATE Detalles SET LineaFra = ?" & _
                            " WHERE Det_Id = ?"
            d.Parameters.Add("LineaFra", OleDbType.Integer, 0, "LineaFra")
            d.Parameters.Add("Det_Id", OleDbType.Integer, 0, "Det_Id")
            DAd.UpdateCommand = d
            DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAd.FillSchema(DS, SchemaType.Source, "Detalles")
            DAd.Fill(DS, "Detalles")
            ' lineafra carries over into the second pass, so lines without a note always follow
            ' the note lines.
            lineafra = 1
            If DS.Tables("Detalles").Rows.Count > 0 Then
                lineafra = 1
                For Each DR In DS.Tables("Detalles").Rows
                    DR.Item("LineaFra") = lineafra
                    lineafra += 1
                Next DR
                DAd.Update(DS, "Detalles")
            End If
            Try
                d.Dispose()
                DAd.Dispose()
                If Not IsNothing(DS.Tables("Detalles")) Then DS.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            ' Second pass: lines on the invoice with no Alb_Id, taken in their current LineaFra
            ' order.
            strSQL = "SELECT * FROM Detalles WHERE Fra_Id=" & regFra.Fra_Id _
                     & " AND Alb_Id IS Null" _
                     & " ORDER BY Detalles.LineaFra"
            DAd = New OleDbDataAdapter(strSQL, ConexionConBD)
            cmdBuilder = New OleDbCommandBuilder(DAd)
            DAd.UpdateCommand = cmdBuilder.GetUpdateCommand
            DAd.InsertCommand = cmdBuilder.GetInsertCommand
            DAd.DeleteCommand = cmdBuilder.GetDeleteCommand
            DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAd.FillSchema(DS, SchemaType.Source, "Detalles")
            DAd.Fill(DS, "Detalles")
            If DS.Tables("Detalles").Rows.Count > 0 Then
                For Each DR In DS.Tables("Detalles").Rows
                    DR.Item("LineaFra") = lineafra
                    lineafra += 1
                Next DR
                DAd.Update(DS, "Detalles")
            End If
            Try
                cmdBuilder.Dispose()
                DAd.Dispose()
                If Not IsNothing(DS.Tables("Detalles")) Then DS.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            baseimp = 0
            cuotaiva = 0
            importe = 0
            totbase = 0
            totcuota = 0
            totimporte = 0
            ' Clears the per-rate accumulators in LIva before the line loop fills them for this
            ' invoice.
            For Cont = 0 To UBound(LIva)
                LIva(Cont).base = 0
                LIva(Cont).civa = 0
                LIva(Cont).crec = 0
            Next Cont
            'Buscamos el IVA de Facturación normal
            strSQL = "SELECT * FROM Detalles WHERE Fra_Id = " & regFra.Fra_Id
            DAd = New OleDbDataAdapter(strSQL, ConexionConBD)
            DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAd.FillSchema(DS, SchemaType.Source, "Detalles")
            DAd.Fill(DS, "Detalles")
            ' For each line, the base is Importe rounded to two decimals, and the quota is the
            ' base times the rate, rounded. Lines with Importe 0 are skipped. The totals are sums
            ' of rounded line values, not a rounding of the sums.
            For Each DR In DS.Tables("Detalles").Rows
                baseimp = ValCDbl(DR("Importe"))
                If baseimp <> 0 Then
                    baseimp = FormatNum(baseimp, 2, True)
                    ' A line whose Iva_Id is 0 or not in LIva has no VAT.
                    cuotaiva = 0
                    ' A null Iva_Id on a line with an amount throws here and ends the routine
                    ' through the outer Catch.
                    idIva = DR("Iva_Id")
                    If idIva > 0 Then
                        For Cont = 0 To UBound(LIva)
                            If idIva = LIva(Cont).Iva_Id Then
                                cuotaiva = baseimp * LIva(Cont).Iva / 100
                                cuotaiva = FormatNum(cuotaiva, 2, True)
                                LIva(Cont).base += baseimp
                                LIva(Cont).civa += cuotaiva
                                ' The surcharge (Rec) applies only when the invoice's RIva_Id is
                                ' 2. It is kept separately in crec for each rate but counted in
                                ' the line's quota and total. Example: base 100, rate 21 and Rec
                                ' 5.2 give a quota of 21 + 5.2 = 26.2 and a line total of 126.2.
                                If regFra.RIva_Id = 2 Then
                                    cuotarec = FormatNum(baseimp * LIva(Cont).Rec / 100, 2, True)
                                    LIva(Cont).crec += cuotarec
                                    cuotaiva += cuotarec
                                End If
                            End If
                        Next Cont
                    End If
                    importe = baseimp + cuotaiva
                    importe = FormatNum(importe, 2, True)
                    totbase += baseimp
                    totcuota += cuotaiva
                    totimporte += importe
                End If
            Next DR
            Try
                DAd.Dispose()
                If Not IsNothing(DS.Tables("Detalles")) Then DS.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            'Grabamos la Factura.
            strSQL = "SELECT * FROM Facturas" _
                         & " WHERE Fra_Id = " & regFra.Fra_Id
            DA = New OleDbDataAdapter(strSQL, ConexionConBD)
            cmdBuilder = New OleDbCommandBuilder(DA)
            DA.UpdateCommand = cmdBuilder.GetUpdateCommand
            DA.InsertCommand = cmdBuilder.GetInsertCommand
            DA.DeleteCommand = cmdBuilder.GetDeleteCommand
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Facturas")
            DA.Fill(DS, "Facturas")
            DR = DS.Tables("Facturas").Rows(0)
            ' The header keeps only the overall totals, with IVA written as 0; the per-rate
            ' figures stay in LIva.
            DR("Base") = totbase
            DR("IVA") = 0
            DR("CuotaIVA") = totcuota
            DR("Importe") = totimporte
            DA.Update(DS, "Facturas")
            Try
                DR = Nothing
                cmdBuilder.Dispose()
                DA.Dispose()
                If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try
            ' Receipts are rebuilt from the invoice's form of payment, with regFPdef used when
            ' that FP row no longer exists.
            If modifVtos Then
                'Facturamos los Vencimientos
                strSQL = "SELECT * FROM FP" & _
                         " WHERE FP_Id = " & regFra.FP_Id
                DAFP = New OleDbDataAdapter(strSQL, ConexionConBD)
                DAFP.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DAFP.FillSchema(DS, SchemaType.Source, "FP")
                DAFP.Fill(DS, "FP")
                If DS.Tables("FP").Rows.Count > 0 Then
                    DR = DS.Tables("FP").Rows(0)
                    With regFP
                        .FP_Id = DR("FP_Id")
                        .Nombre = DR("Nombre")
                        .Plazos = DR("Plazos")
                        .PDias = DR("PDias")
                        .MDias = DR("MDias")
                        .DM = DR("DM")
                    End With
                    DR = Nothing
                Else
                    With regFP
                        .FP_Id = regFPdef.FP_Id
                        .Nombre = regFPdef.Nombre
                        .Plazos = regFPdef.Plazos
                        .PDias = regFPdef.PDias
                        .MDias = regFPdef.MDias
                        .DM = regFPdef.DM
                    End With

                End If
                Try
                    ' se limpia el DataSet, se destruye el Adaptador 
                    DAFP.Dispose()
                    If Not IsNothing(DS.Tables("FP")) Then DS.Tables.Remove("FP")
                Catch ex As Exception
                End Try

                strSQL = "SELECT * FROM Recibos WHERE Fra_Id = " & regFra.Fra_Id
                DAR = New OleDbDataAdapter(strSQL, ConexionConBD)
                CB = New OleDbCommandBuilder(DAR)
                DAR.UpdateCommand = CB.GetUpdateCommand
                DAR.InsertCommand = CB.GetInsertCommand
                DAR.DeleteCommand = CB.GetDeleteCommand
                DAR.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DAR.FillSchema(DS, SchemaType.Source, "Recibos")
                DAR.Fill(DS, "Recibos")
                Plazos = regFP.Plazos           'Número de Plazos a realizar
                numActl = DS.Tables.Item("Recibos").Rows.Count
                NumPla = 0
                fechaAux = regFra.fecha
                ' The first due date is the invoice date plus PDias in the DM interval, and each
                ' later due date adds MDias. Each amount is the total divided by Plazos, rounded,
                ' and the last plazo takes the remainder so the receipts add up exactly: 100 in 3
                ' plazos gives 33.33, 33.33 and 33.34.
                fechaAux = DateAdd(regFP.DM, regFP.PDias, fechaAux)
                importe = totimporte / regFP.Plazos
                importe = FormatNum(importe, 2, True)
                For Cont = 0 To regFP.Plazos - 1
                    If Cont = regFP.Plazos - 1 Then
                        importe = totimporte - totImporteRec
                    End If
                    totImporteRec += importe
                    ' Existing receipts are reused in row order and overwritten, and extra plazos
                    ' get new rows. Each receipt's Numero is "FRA " plus the invoice number padded
                    ' to four digits, so invoice 12 gives "FRA 0012".
                    If NumPla <= numActl - 1 Then          ' Hay recibos que modificar
                        DR = DS.Tables.Item("Recibos").Rows(NumPla)
                        DR.Item("Numero") = ValString("FRA " & Format(regFra.numero, "0000"), 0, Nothing)
                        DR.Item("Cl_Id") = regFra.Cl_Id
                        DR.Item("Fra_Id") = regFra.Fra_Id
                        DR.Item("Importe") = importe
                        DR.Item("Lugar") = regEmp.Poblacion
                        DR.Item("Fecha") = regFra.fecha
                        DR.Item("Vto") = fechaAux
                        DR.Item("NPlazo") = NumPla + 1
                        DR.Item("TPlazo") = regFP.Plazos
                        DR.Item("ER_Id") = 1
                        DR = Nothing
                        NumPla += 1
                    Else                                ' Añadir un recibo
                        DR = DS.Tables.Item("Recibos").NewRow()
                        DR.Item("Numero") = ValString("FRA " & Format(regFra.numero, "0000"), 0, Nothing)
                        DR.Item("Cl_Id") = regFra.Cl_Id
                        DR.Item("Fra_Id") = regFra.Fra_Id
                        DR.Item("Importe") = importe
                        DR.Item("Lugar") = regEmp.Poblacion
                        DR.Item("Fecha") = regFra.fecha
                        DR.Item("Vto") = fechaAux
                        DR.Item("NPlazo") = NumPla + 1
                        DR.Item("TPlazo") = regFP.Plazos
                        DR.Item("ER_Id") = 1
                        DS.Tables.Item("Recibos").Rows.Add(DR)
                        DR = Nothing
                        NumPla += 1
                    End If
                    fechaAux = DateAdd(regFP.DM, regFP.MDias, fechaAux)
                Next Cont

                'Borrar exceso de Recibos
                If NumPla < numActl Then
                    ' Receipts beyond the number of plazos are marked deleted. With Plazos 0 the
                    ' loop above never runs, and every existing receipt is deleted.
                    For Cont = NumPla + 1 To numActl         ' Hay recibos a eliminar
                        DS.Tables("Recibos").Rows(Cont - 1).Delete()
                    Next Cont
                End If
                ' A single Update writes the changed, added and deleted receipts together.
                DAR.Update(DS, "Recibos")

                Try
                    DR = Nothing
                    CB.Dispose()
                    DAR.Dispose()
                    If Not IsNothing(DS.Tables("Recibos")) Then DS.Tables.Remove("Recibos")
                Catch ex As Exception
                End Try
            End If
' Every GoTo lands here. Any exception is shown and ends the routine, and the connection is then
' closed below.
Salir:
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
        ' Reached after success, after an error and after any GoTo Salir; callers that go on using
        ' the database must reopen the connection.
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        Try
            ' se limpia el DataSet
            DS.Tables.Clear()
            DS.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Takes delivery note numAlbaran off its invoice and recomputes that invoice. The note's
    ''' heading line is deleted, its other lines are renumbered from 1 and lose their Fra_Id, and
    ''' its FraNum becomes 0. If other notes remain on the invoice, FacturarAlbaran is re-run for
    ''' the first of them. Then the totals, and with modifVtos the receipts, are recomputed from the
    ''' lines still on the invoice. numAlbaran is set to 0 when the note was not invoiced. The
    ''' invoice itself is never deleted here, even when left empty.
    ''' </summary>
    Public Sub QuitFacturarAlbaran(ByRef numAlbaran As Long, ByVal modifVtos As Boolean)
        Dim DS As DataSet           ' Objeto DataSet
        Dim cmdBuilder, CB As OleDbCommandBuilder
        Dim d As OleDbCommand
        Dim linea As Integer
        Dim DA, DAd, DAFP, DAR As OleDbDataAdapter   ' Objeto Adaptador
        Dim DR As DataRow
        Dim numalb As Long
        Dim regAlb As datAlb
        Dim regFra As datFra
        Dim Cont As Integer
        Dim Fecha As Date
        Dim baseimp, cuotaiva, cuotarec, importe As Double
        Dim idIva As Integer
        Dim regFP As datFP
        Dim strDato, msgInf, strConcep As String
        Dim dblBase, dblCuota, dblImporte As Double
        Dim Plazos, numActl, NumPla As Integer
        Dim totImporteRec As Double

        Try
            DS = New DataSet

            ' Abrimos Albaran
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            strDato = "SELECT * FROM Albaranes WHERE Numero = " & numAlbaran
            DA = New OleDbDataAdapter(strDato, ConexionConBD)
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Albaranes")
            DA.Fill(DS, "Albaranes")
            If DS.Tables("Albaranes").Rows.Count = 0 Then
                MsgBox("El Albaran no existe", MsgBoxStyle.OkOnly, "")
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
                GoTo Salir
            End If
            DR = DS.Tables("Albaranes").Rows(0)
            With regAlb
                .Alb_Id = DR("Alb_Id")
                .numero = DR("Numero")
                .fecha = DR("Fecha")
                .Cl_Id = DR("Cl_Id")
                .ObservAlb = ValString(DR("ObservAlb"), 0, "")
                .ObservAlbImpr = ValString(DR("ObservAlbImpr"), 0, "")
                .ObservFra = ValString(DR("ObservFra"), 0, "")
                .FP_Id = DR("FP_Id")
                .RIva_Id = DR("RIva_Id")
                ' ValCDbl turns a null FraNum into 0, which the check below treats as not
                ' invoiced.
                .FraNum = ValCDbl(DR("FraNum"))
            End With
            DR = Nothing
            Try
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            If regAlb.FraNum = 0 Then
                msgInf = "El Albaran " & numAlbaran
                msgInf = msgInf & " no está facturado."
                MsgBox(msgInf, MsgBoxStyle.OkOnly, "")
                numAlbaran = 0
                GoTo Salir
            End If
            'Desfacturamos el albaran
            strConcep = "Albaran " & regAlb.numero & " de " & regAlb.fecha
            ' The heading line is found by rebuilding the Concepto text that FacturarAlbaran gave
            ' it. The note's number and date, converted in the same culture, must produce the same
            ' text, otherwise the line stays.
            strDato = "DELETE FROM Detalles WHERE Alb_Id = " & regAlb.Alb_Id
            strDato = strDato & " AND Concepto = ?"
            d = New OleDbCommand(strDato, ConexionConBD)
            d.Parameters.AddWithValue("Concepto", strConcep)
            d.ExecuteNonQuery()
            d.Dispose()
            strDato = "SELECT * FROM Detalles WHERE Alb_Id = " & regAlb.Alb_Id
            strDato = strDato & " ORDER BY LineaAlb"
            DAd = New OleDbDataAdapter(strDato, ConexionConBD)
            cmdBuilder = New OleDbCommandBuilder(DAd)
            DAd.UpdateCommand = cmdBuilder.GetUpdateCommand
            DAd.InsertCommand = cmdBuilder.GetInsertCommand
            DAd.DeleteCommand = cmdBuilder.GetDeleteCommand
            DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAd.FillSchema(DS, SchemaType.Source, "Detalles")
            DAd.Fill(DS, "Detalles")
            ' The remaining note lines get LineaAlb 1, 2, 3 and so on again, closing the gap the
            ' heading line left.
            linea = 1
            For Each DR In DS.Tables("Detalles").Rows
                DR("LineaAlb") = linea
                linea += 1
            Next DR
            DAd.Update(DS, "Detalles")
            Try
                cmdBuilder.Dispose()
                DAd.Dispose()
                If Not IsNothing(DS.Tables("Detalles")) Then DS.Tables.Remove("Detalles")

            Catch ex As Exception
            End Try

            ' The note is detached first and then its lines lose their Fra_Id, so the invoice's
            ' line queries below no longer see them.
            strDato = "UPDATE Albaranes SET FraNum = 0" & " WHERE Albaranes.Alb_Id = " & regAlb.Alb_Id
            d = New OleDbCommand(strDato, ConexionConBD)
            d.ExecuteNonQuery()

            strDato = "UPDATE Detalles SET Fra_Id = Null" & " WHERE Detalles.Alb_Id = " & regAlb.Alb_Id
            d = New OleDbCommand(strDato, ConexionConBD)
            d.ExecuteNonQuery()
            d.Dispose()

            'Actualizamos la factura del albaran
            strDato = "SELECT Numero FROM Albaranes WHERE FraNum = " & regAlb.FraNum
            ' Any note still carrying this invoice number triggers a full refresh through
            ' FacturarAlbaran. That note already has a FraNum, so no heading line is added and the
            ' invoice keeps its number.
            DAd = New OleDbDataAdapter(strDato, ConexionConBD)
            DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAd.FillSchema(DS, SchemaType.Source, "Albaranes")
            DAd.Fill(DS, "Albaranes")
            If DS.Tables("Albaranes").Rows.Count > 0 Then
                numalb = ValCDbl(DS.Tables("Albaranes").Rows(0)("Numero"))
                ' The call below closes the shared connection when it finishes, so it is opened
                ' again for the totals below.
                'se actualiza la factura del mismo albaran
                FacturarAlbaran(numalb, regAlb.FraNum, FechaFra.FechaAlbaran, Now.Date, False, False, modifVtos, False)
                If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            End If
            Try
                DAd.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            baseimp = 0
            cuotaiva = 0
            importe = 0
            dblBase = 0
            dblCuota = 0
            dblImporte = 0
            For Cont = 0 To UBound(LIva)
                LIva(Cont).base = 0
                LIva(Cont).civa = 0
                LIva(Cont).crec = 0
            Next Cont

            'Calculamos el Total de la Factura
            strDato = "SELECT Fra_Id FROM Facturas WHERE Numero = " & regAlb.FraNum
            d = New OleDbCommand(strDato, ConexionConBD)
            regFra.Fra_Id = ValCDbl(d.ExecuteScalar())
            d.Dispose()
            ' The receipts and the recargo below need the invoice's own number, client, date, FP
            ' and régimen.
            DA = New OleDbDataAdapter("SELECT * FROM Facturas WHERE Fra_Id = ?", ConexionConBD)
            DA.SelectCommand.Parameters.AddWithValue("Fra_Id", regFra.Fra_Id)
            DA.Fill(DS, "Fra")
            DR = DS.Tables("Fra").Rows(0)
            With regFra
                .numero = DR("Numero")
                .fecha = DR("Fecha")
                .Cl_Id = DR("Cl_Id")
                .FP_Id = DR("FP_Id")
                .RIva_Id = DR("RIva_Id")
            End With
            DS.Tables.Remove("Fra")
            DA.Dispose()
            strDato = "SELECT * FROM Detalles WHERE Fra_Id = " & regFra.Fra_Id
            DAd = New OleDbDataAdapter(strDato, ConexionConBD)
            DAd.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAd.FillSchema(DS, SchemaType.Source, "Detalles")
            DAd.Fill(DS, "Detalles")
            ' Same per-line calculation as in FacturarAlbaran, over the lines still on the
            ' invoice. Once the last note has left, only lines without a note count, and an
            ' invoice with no priced lines gets totals of 0.
            For Each DR In DS.Tables("Detalles").Rows
                baseimp = ValCDbl(DR("Importe"))
                If baseimp <> 0 Then
                    baseimp = FormatNum(baseimp, 2, True)
                    cuotaiva = 0
                    idIva = DR("Iva_Id")
                    If idIva > 0 Then
                        For Cont = 0 To UBound(LIva)
                            If idIva = LIva(Cont).Iva_Id Then
                                cuotaiva = baseimp * LIva(Cont).Iva / 100
                                cuotaiva = FormatNum(cuotaiva, 2, True)
                                LIva(Cont).base += baseimp
                                LIva(Cont).civa += cuotaiva
                                If regFra.RIva_Id = 2 Then
                                    cuotarec = FormatNum(baseimp * LIva(Cont).Rec / 100, 2, True)
                                    LIva(Cont).crec += cuotarec
                                    cuotaiva += cuotarec
                                End If
                            End If
                        Next Cont
                    End If
                    importe = baseimp + cuotaiva
                    importe = FormatNum(importe, 2, True)
                    dblBase += baseimp
                    dblCuota += cuotaiva
                    dblImporte += importe
                End If
            Next DR
            Try
                DAd.Dispose()
                If Not IsNothing(DS.Tables("Detalles")) Then DS.Tables.Remove("Detalles")
            Catch ex As Exception
            End Try

            'Grabamos la factura
            strDato = "SELECT * FROM Facturas WHERE Fra_Id = " & regFra.Fra_Id
            DA = New OleDbDataAdapter(strDato, ConexionConBD)
            cmdBuilder = New OleDbCommandBuilder(DA)
            DA.UpdateCommand = cmdBuilder.GetUpdateCommand
            DA.InsertCommand = cmdBuilder.GetInsertCommand
            DA.DeleteCommand = cmdBuilder.GetDeleteCommand
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Facturas")
            DA.Fill(DS, "Facturas")
            DR = DS.Tables("Facturas").Rows(0)
            DR("Base") = dblBase
            DR("IVA") = 0
            DR("CuotaIVA") = dblCuota
            DR("Importe") = dblImporte
            DA.Update(DS, "Facturas")
            Try
                DR = Nothing
                cmdBuilder.Dispose()
                DA.Dispose()
                If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try

            ' Receipts follow the same plazo split as in FacturarAlbaran, using the new total.
            If modifVtos Then
                'Facturamos los Vencimientos
                strDato = "SELECT * FROM FP" & _
                      " WHERE FP_Id = " & regFra.FP_Id
                DAFP = New OleDbDataAdapter(strDato, ConexionConBD)
                DAFP.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DAFP.FillSchema(DS, SchemaType.Source, "FP")
                DAFP.Fill(DS, "FP")
                If DS.Tables("FP").Rows.Count > 0 Then
                    DR = DS.Tables("FP").Rows(0)
                    With regFP
                        .FP_Id = DR("FP_Id")
                        .Nombre = DR("Nombre")
                        .Plazos = DR("Plazos")
                        .PDias = DR("PDias")
                        .MDias = DR("MDias")
                        .DM = DR("DM")
                    End With
                    DR = Nothing
                Else
                    With regFP
                        .FP_Id = regFPdef.FP_Id
                        .Nombre = regFPdef.Nombre
                        .Plazos = regFPdef.Plazos
                        .PDias = regFPdef.PDias
                        .MDias = regFPdef.MDias
                        .DM = regFPdef.DM
                    End With
                End If
                Try
                    ' se limpia el DataSet, se destruye el Adaptador
                    DAFP.Dispose()
                    If Not IsNothing(DS.Tables("FP")) Then DS.Tables.Remove("FP")
                Catch ex As Exception
                End Try

                strDato = "SELECT * FROM Recibos WHERE Fra_Id = " & regFra.Fra_Id
                DAR = New OleDbDataAdapter(strDato, ConexionConBD)
                CB = New OleDbCommandBuilder(DAR)
                DAR.UpdateCommand = CB.GetUpdateCommand
                DAR.InsertCommand = CB.GetInsertCommand
                DAR.DeleteCommand = CB.GetDeleteCommand
                DAR.MissingSchemaAction = MissingSchemaAction.AddWithKey
                DAR.FillSchema(DS, SchemaType.Source, "Recibos")
                DAR.Fill(DS, "Recibos")

                Plazos = regFP.Plazos           'Número de Plazos a realizar
                numActl = DS.Tables.Item("Recibos").Rows.Count
                NumPla = 0
                Fecha = regFra.fecha

                Fecha = DateAdd(regFP.DM, regFP.PDias, Fecha)
                importe = dblImporte / regFP.Plazos
                importe = FormatNum(importe, 2, True)
                For Cont = 0 To regFP.Plazos - 1
                    If Cont = regFP.Plazos - 1 Then
                        importe = dblImporte - totImporteRec
                    End If
                    totImporteRec += importe
                    If NumPla <= numActl - 1 Then          ' Hay recibos que modificar
                        DR = DS.Tables.Item("Recibos").Rows(NumPla)
                        DR.Item("Numero") = ValString("FRA " & Format(regFra.numero, "0000"), 0, Nothing)
                        DR.Item("Cl_Id") = regFra.Cl_Id
                        DR.Item("Fra_Id") = regFra.Fra_Id
                        DR.Item("Importe") = importe
                        DR.Item("Lugar") = regEmp.Poblacion
                        DR.Item("Fecha") = regFra.fecha
                        DR.Item("Vto") = Fecha
                        DR.Item("NPlazo") = NumPla + 1
                        DR.Item("TPlazo") = regFP.Plazos
                        DR.Item("ER_Id") = 1
                        DR = Nothing
                        NumPla += 1
                    Else                                ' Añadir un recibo
                        DR = DS.Tables.Item("Recibos").NewRow()
                        DR.Item("Numero") = ValString("FRA " & Format(regFra.numero, "0000"), 0, Nothing)
                        DR.Item("Cl_Id") = regFra.Cl_Id
                        DR.Item("Fra_Id") = regFra.Fra_Id
                        DR.Item("Importe") = importe
                        DR.Item("Lugar") = regEmp.Poblacion
                        DR.Item("Fecha") = regFra.fecha
                        DR.Item("Vto") = Fecha
                        DR.Item("NPlazo") = NumPla + 1
                        DR.Item("TPlazo") = regFP.Plazos
                        DR.Item("ER_Id") = 1
                        DS.Tables.Item("Recibos").Rows.Add(DR)
                        DR = Nothing
                        NumPla += 1
                    End If
                    Fecha = DateAdd(regFP.DM, regFP.MDias, Fecha)
                Next Cont

                'Borrar exceso de Recibos
                If NumPla < numActl Then
                    For Cont = NumPla + 1 To numActl         ' Hay recibos a eliminar
                        DS.Tables("Recibos").Rows(Cont - 1).Delete()
                    Next Cont
                End If
                DAR.Update(DS, "Recibos")

                Try
                    DR = Nothing
                    CB.Dispose()
                    DAR.Dispose()
                    If Not IsNothing(DS.Tables("Recibos")) Then DS.Tables.Remove("Recibos")
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
Salir:
        ' Reached both by GoTo Salir from inside the Try and by leaving the Try normally.
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        Try
            ' se limpia el DataSet
            DS.Tables.Clear()
            DS.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes a delivery note and all its lines. The note is found by number when numAlbaran is
    ''' greater than 0, otherwise by Alb_Id. An invoiced note is first taken off its invoice by
    ''' QuitFacturarAlbaran, which rebuilds the receipts and closes the connection, so the
    ''' connection is reopened before the deletes. A note that does not exist is ignored without a
    ''' message.
    ''' </summary>
    Public Sub EliminarAlbaran(ByVal numAlbaran As Long, ByVal numIdAlb As Long)
        Dim DS As DataSet           ' Objeto DataSet
        Dim DA As OleDbDataAdapter   ' Objeto Adaptador
        Dim DC As OleDbCommand
        Dim regAlb As datAlb
        Dim numFra As Long
        Dim strSQL As String

        Try
            DS = New DataSet

            ' Abrimos Albaran
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            If numAlbaran > 0 Then
                strSQL = "SELECT Alb_Id, Numero, FraNum FROM Albaranes" _
                         & " WHERE Numero = " & numAlbaran
            Else
                strSQL = "SELECT Alb_Id, Numero, FraNum FROM Albaranes" _
                         & " WHERE Alb_Id = " & numIdAlb
            End If
            DA = New OleDbDataAdapter(strSQL, ConexionConBD)
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Albaranes")
            DA.Fill(DS, "Albaranes")
            If DS.Tables("Albaranes").Rows.Count = 0 Then
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
                GoTo Salir
            End If
            With regAlb
                .Alb_Id = ValCDbl(DS.Tables("Albaranes").Rows(0)("Alb_Id"))
                ' The number read here replaces numAlbaran, so a call made by Alb_Id still gives
                ' QuitFacturarAlbaran a number.
                numAlbaran = ValCDbl(DS.Tables("Albaranes").Rows(0)("Numero"))
                numFra = ValCDbl(DS.Tables("Albaranes").Rows(0)("FraNum"))
            End With

            'Eliminamos el albaran de la factura
            Try
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try
            If numFra > 0 Then
                QuitFacturarAlbaran(numAlbaran, True)
            End If
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            'Kitamos las Lineas de detalle del albaran
            strSQL = "DELETE * FROM Detalles WHERE Alb_Id = " & regAlb.Alb_Id
            DC = New OleDbCommand(strSQL, ConexionConBD)
            DC.ExecuteNonQuery()

            'Borramos el albaran
            strSQL = "DELETE * FROM Albaranes WHERE Alb_Id = " & regAlb.Alb_Id
            DC = New OleDbCommand(strSQL, ConexionConBD)
            DC.ExecuteNonQuery()
            DC.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
Salir:
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        Try
            ' se limpia el DataSet
            DS.Tables.Clear()
            DS.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes an invoice but keeps its delivery notes. Each note on it is detached with
    ''' QuitFacturarAlbaran without rebuilding receipts. Then the invoice's lines with no note,
    ''' optionally its receipts, and the header are deleted. The invoice is found by number when
    ''' numFactura is greater than 0, otherwise by Fra_Id, and a missing invoice is ignored.
    ''' </summary>
    Public Sub EliminarFactura(ByVal numFactura As Long, ByVal numIdFra As Long, ByVal delVtos As Boolean)
        Dim DS As DataSet           ' Objeto DataSet
        Dim DA As OleDbDataAdapter   ' Objeto Adaptador
        Dim DC As OleDbCommand
        Dim DR As DataRow
        Dim regAlb As datAlb
        Dim regFra As datFra
        Dim strSQL As String

        Try
            DS = New DataSet

            ' Abrimos la Factura
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            If numFactura > 0 Then
                strSQL = "SELECT Fra_Id, Numero FROM Facturas" _
                         & " WHERE Numero = " & numFactura
            Else
                strSQL = "SELECT Fra_Id, Numero FROM Facturas" _
                         & " WHERE Fra_Id = " & numIdFra
            End If

            DA = New OleDbDataAdapter(strSQL, ConexionConBD)
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Facturas")
            DA.Fill(DS, "Facturas")
            If DS.Tables("Facturas").Rows.Count = 0 Then
                DA.Dispose()
                If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
                GoTo Salir
            End If
            With regFra
                .Fra_Id = ValCDbl(DS.Tables("Facturas").Rows(0)("Fra_Id"))
                .numero = ValCDbl(DS.Tables("Facturas").Rows(0)("Numero"))
            End With
            Try
                DA.Dispose()
                If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try

            'Buscamos los Albaranes Facturados en la factura
            strSQL = "SELECT Numero FROM Albaranes" _
                     & " WHERE FraNum = " & regFra.numero
            DA = New OleDbDataAdapter(strSQL, ConexionConBD)
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Albaranes")
            DA.Fill(DS, "Albaranes")
            ' Each detach re-runs FacturarAlbaran for the notes still on the invoice and closes
            ' the connection. The next QuitFacturarAlbaran reopens it, and it is reopened after
            ' the loop for the deletes. The list of notes was read before the loop, so these calls
            ' do not change it.
            For Each DR In DS.Tables("Albaranes").Rows
                regAlb.numero = DR("Numero")
                QuitFacturarAlbaran(regAlb.numero, False)
            Next DR
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            Try
                ' se limpia el DataSet, se destruye el Adaptador
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'Eliminamos las Lineas Sin Albaran de la factura y la factura
            strSQL = "DELETE * FROM Detalles WHERE Alb_Id IS Null" _
                     & " AND Fra_Id = " & regFra.Fra_Id
            DC = New OleDbCommand(strSQL, ConexionConBD)
            DC.ExecuteNonQuery()

            ' With delVtos False the receipts are left as they are.
            If delVtos Then
                strSQL = "DELETE * FROM Recibos WHERE Fra_Id = " & regFra.Fra_Id
                DC.CommandText = strSQL
                DC.ExecuteNonQuery()
            End If

            strSQL = "DELETE * FROM Facturas WHERE Fra_Id = " & regFra.Fra_Id
            DC.CommandText = strSQL
            DC.ExecuteNonQuery()

            DC.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
Salir:
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        Try
            ' se limpia el DataSet
            DS.Tables.Clear()
            DS.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Deletes an invoice together with every delivery note on it and those notes' lines. It then
    ''' deletes the invoice's own lines with no note, optionally its receipts, and the header.
    ''' Unlike EliminarFactura, nothing is recalculated, because everything tied to the invoice
    ''' goes. The invoice is found by number when numFactura is greater than 0, otherwise by Fra_Id,
    ''' and a missing invoice is ignored.
    ''' </summary>
    Public Sub EliminarFacturaAlbaranes(ByVal numFactura As Long, ByVal numIdFra As Long, ByVal delVtos As Boolean)
        Dim DS As DataSet           ' Objeto DataSet
        Dim DA, DAFra As OleDbDataAdapter   ' Objeto Adaptador
        Dim cmdBuilder As OleDbCommandBuilder
        Dim DC As OleDbCommand
        Dim DR As DataRow
        Dim regFra As datFra
        Dim numdfra As Long
        Dim strSQL As String

        Try
            DS = New DataSet

            ' Abrimos la Factura
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            If numFactura > 0 Then
                strSQL = "SELECT Fra_Id, Numero FROM Facturas" _
                         & " WHERE Numero = " & numFactura
            Else
                strSQL = "SELECT Fra_Id, Numero FROM Facturas" _
                         & " WHERE Fra_Id = " & numIdFra
            End If

            DAFra = New OleDbDataAdapter(strSQL, ConexionConBD)
            DAFra.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DAFra.FillSchema(DS, SchemaType.Source, "Facturas")
            DAFra.Fill(DS, "Facturas")
            If DS.Tables("Facturas").Rows.Count = 0 Then
                DAFra.Dispose()
                If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
                GoTo Salir
            End If
            With regFra
                .Fra_Id = ValCDbl(DS.Tables("Facturas").Rows(0)("Fra_Id"))
                numdfra = ValCDbl(DS.Tables("Facturas").Rows(0)("Numero"))
            End With
            Try
                ' se limpia el DataSet, se destruye el Adaptador
                DAFra.Dispose()
                If Not IsNothing(DS.Tables("Facturas")) Then DS.Tables.Remove("Facturas")
            Catch ex As Exception
            End Try

            'Buscamos los Albaranes Facturados en la factura
            strSQL = "SELECT * FROM Albaranes" _
                     & " WHERE FraNum = " & numdfra
            DA = New OleDbDataAdapter(strSQL, ConexionConBD)
            cmdBuilder = New OleDbCommandBuilder(DA)
            DA.UpdateCommand = cmdBuilder.GetUpdateCommand
            DA.InsertCommand = cmdBuilder.GetInsertCommand
            DA.DeleteCommand = cmdBuilder.GetDeleteCommand
            DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DA.FillSchema(DS, SchemaType.Source, "Albaranes")
            DA.Fill(DS, "Albaranes")
            Dim Alb_Id As Long
            ' One command object is reused for all the deletes by changing its CommandText.
            DC = New OleDbCommand
            DC.Connection = ConexionConBD
            ' Each note's lines are deleted at once by SQL. DR.Delete only marks the row, which
            ' stays in Rows, so the For Each carries on, and DA.Update below sends all the note
            ' deletions together.
            For Each DR In DS.Tables("Albaranes").Rows
                Alb_Id = DR("Alb_Id")
                strSQL = "DELETE * FROM Detalles WHERE Alb_Id = " & Alb_Id
                DC.CommandText = strSQL
                DC.ExecuteNonQuery()
                DR.Delete()
            Next DR
            DA.Update(DS, "Albaranes")
            Try
                ' se limpia el DataSet, se destruye el Adaptador
                DA.Dispose()
                If Not IsNothing(DS.Tables("Albaranes")) Then DS.Tables.Remove("Albaranes")
            Catch ex As Exception
            End Try

            'Eliminamos las Lineas Sin Albaran de la factura y la factura
            strSQL = "DELETE * FROM Detalles WHERE Alb_Id IS Null" _
                     & " AND Fra_Id = " & regFra.Fra_Id
            DC.CommandText = strSQL
            DC.ExecuteNonQuery()

            If delVtos Then
                strSQL = "DELETE * FROM Recibos WHERE Fra_Id = " & regFra.Fra_Id
                DC.CommandText = strSQL
                DC.ExecuteNonQuery()
            End If

            strSQL = "DELETE * FROM Facturas WHERE Fra_Id = " & regFra.Fra_Id
            DC.CommandText = strSQL
            DC.ExecuteNonQuery()

            DC.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
Salir:

        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        Try
            ' se limpia el DataSet
            DS.Tables.Clear()
            DS.Dispose()
        Catch ex As Exception
        End Try
    End Sub

End Module
