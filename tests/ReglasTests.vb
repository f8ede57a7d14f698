''' <summary>
''' Reglas puras de modSyroRex en las que descansan todos los trabajos.
''' </summary>
Public Class ReglasTests

    <Fact>
    Public Sub FormatNumRedondeaYTrunca()
        ' 12.125 is an exact binary midpoint, so 12.13 shows rounding half away from zero, not to
        ' even.
        Assert.Equal(12.13, modSyroRex.FormatNum(12.125, 2, True))
        Assert.Equal(-12.13, modSyroRex.FormatNum(-12.125, 2, True))
        ' With False the digits past the second decimal are cut, so 12.129 gives 12.12.
        Assert.Equal(12.12, modSyroRex.FormatNum(12.129, 2, False))
        ' Leaving out the third argument rounds.
        Assert.Equal(12.13, modSyroRex.FormatNum(12.125, 2))
    End Sub

    <Fact>
    Public Sub ValCDateCompletaLaFechaYCaeEnDatError()
        Assert.Equal("05/03/" & Now.Year, modSyroRex.ValCDate("0503", "E", Now.Date))
        ' A two-digit year 24 becomes 2024.
        Assert.Equal("05/03/2024", modSyroRex.ValCDate("050324", "E", Now.Date))
        ' "i" swaps day and month.
        Assert.Equal("03/05/2024", modSyroRex.ValCDate("05/03/2024", "i", Now.Date))
        ' Input that cannot be read returns the third argument as is.
        Assert.Equal("01/02/2023", modSyroRex.ValCDate("xx", "E", "01/02/2023"))
        Assert.Equal("sin fecha", modSyroRex.ValCDate("xx", "E", "sin fecha"))
    End Sub

    <Fact>
    Public Sub ValStringCortaYDaElValorPorDefecto()
        Assert.Equal("Fact", modSyroRex.ValString("Facturas", 4, ""))
        Assert.Equal("Facturas", modSyroRex.ValString("Facturas"))
        Assert.Equal("", modSyroRex.ValString(DBNull.Value))
        Assert.Equal("-", modSyroRex.ValString("  ", 0, "-"))
    End Sub

    <Fact>
    Public Sub ValCodigoRellenaConCeros()
        ' Input is uppercased, the dot dropped, and zeros inserted between letters and digits to
        ' reach length 9.
        Assert.Equal("AB0000012", modSyroRex.ValCodigo("ab.12", 9))
        Assert.Equal("CLI000000", modSyroRex.ValCodigo(" cli ", 9))
        ' Blank input gives an empty code.
        Assert.Equal("", modSyroRex.ValCodigo("   ", 9))
    End Sub

End Class
