Imports System.IO
Imports Xunit

''' <summary>
''' Exercises the expression evaluators in modExpressions, their shared error flag in modVarTypes,
''' and the backup copying in modFileManager.
''' </summary>
Public Class KernelTests

    ' The expression engine reads numbers with the decimal symbol the start takes from the culture.
    Public Sub New()
        ' xUnit builds a new instance for each test, so every test starts the program first.
        IniciarTrasLicencia()
    End Sub

    ' Measurement formulas: the arithmetic of a measurement line (modExpressions).
    <Fact>
    Public Sub Formula_de_medicion_respeta_prioridades_y_parentesis()
        ' Precedence: 3*4 = 12, then 2+12 = 14.
        Assert.Equal(14D, modExpressions.EvaluarExpresionAlgebraica("2+3*4", ""))
        Assert.Equal(20D, modExpressions.EvaluarExpresionAlgebraica("(2+3)*4", ""))
        ' Left to right: 10-4 = 6, then 6-3 = 3.
        Assert.Equal(3D, modExpressions.EvaluarExpresionAlgebraica("10-4-3", ""))
        ' "3,5" reads as 3.5 with the comma decimal symbol, giving 7.
        Assert.Equal(7D, modExpressions.EvaluarExpresionAlgebraica("3,5*2", ""))
        Assert.False(modVarTypes.error_en_expresion)
    End Sub

    <Fact>
    Public Sub Formula_con_variables_toma_superficie_y_medicion_tipo()
        ' With S = 10 and T = 3: 10*2 + 3 = 23.
        Assert.Equal(23D, modExpressions.EvaluarExpresionFormula("S*2+T", 10D, 3D))
        Assert.False(modVarTypes.error_en_expresion)
    End Sub

    <Fact>
    Public Sub Condicion_booleana_combina_comparaciones()
        Assert.True(modExpressions.EvaluarExpresionBooleana("[S>100]&[T<5]", 150D, 3D))
        Assert.False(modExpressions.EvaluarExpresionBooleana("[S>100]&[T<5]", 150D, 7D))
        Assert.True(modExpressions.EvaluarExpresionBooleana("[S>100]|[T<5]", 50D, 3D))
        ' Negative literals inside conditions: 5 > -1 and -3 < -2.
        Assert.True(modExpressions.EvaluarExpresionBooleana("[S>-1]&[T<-2]", 5D, -3D))
        ' Comparisons give 1 when true and 0 when false.
        Assert.Equal(1D, modExpressions.EvaluarExpresionParametricaDecimal("a>-1", 0, "", Nothing))
        Assert.Equal(0D, modExpressions.EvaluarExpresionParametricaDecimal("a<-2*3", 0, "", Nothing))
        Assert.False(modVarTypes.error_en_expresion)
    End Sub

    ' A function call carries its own argument, so it may end the expression or be all of it.
    <Fact>
    Public Sub Expresion_parametrica_que_termina_en_funcion()
        modVarTypes.error_en_expresion = False ' as the callers do; this evaluation does not clear it
        Assert.Equal(3D, modExpressions.EvaluarExpresionParametricaDecimal("ABS(-3)", 0, "", Nothing))
        Assert.False(modVarTypes.error_en_expresion)
        ' The function result joins the sum: 2 + 3 = 5.
        Assert.Equal(5D, modExpressions.EvaluarExpresionParametricaDecimal("2+ABS(-3)", 0, "", Nothing))
        Assert.False(modVarTypes.error_en_expresion)
    End Sub

    <Fact>
    Public Sub Formula_mal_formada_marca_el_error()
        ' Three malformed forms are each checked for raising the flag: a missing operand, round
        ' brackets in place of square ones, and two bracketed conditions with no operator between
        ' them.
        modExpressions.EvaluarExpresionAlgebraica("2+*3", "")
        Assert.True(modVarTypes.error_en_expresion)
        Assert.False(modExpressions.EvaluarExpresionCondicional("(S>1)", 5D, 0D))
        Assert.True(modVarTypes.error_en_expresion)
        Assert.False(modExpressions.EvaluarExpresionBooleana("[S>100][T<5]", 150D, 7D))
        Assert.True(modVarTypes.error_en_expresion)
    End Sub

    ' The budget as opened is kept and Help - Recover copies it back after later changes.
    <Fact>
    Public Sub Presupuesto_original_se_guarda_y_se_recupera()
        ' A unique folder per run keeps parallel or leftover runs apart.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "brateto_j10_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' directorio_copias_seguridad is shared module state, so it is restored in Finally.
        Dim copias_antes As String = modVarTypes.directorio_copias_seguridad
        Try
            modVarTypes.directorio_copias_seguridad = dir & "\copias\"
            Dim presupuesto As String = dir & "\Obra.pm7"
            File.WriteAllText(modFileManager.RutaLocal(presupuesto), "version inicial")

            modFileManager.BackupArchivoOriginal(presupuesto)
            modVarTypes.numMove = 12
            Dim copia As String = modFileManager.BackupArchivo("Obra", presupuesto, False, True)
            ' Changing the file after both copies proves the copies kept the content as opened.
            File.WriteAllText(modFileManager.RutaLocal(presupuesto), "version modificada")

            Assert.Equal(0, modVarTypes.numMove)
            Assert.Equal("version inicial", File.ReadAllText(modFileManager.RutaLocal(copia)))
            Dim recuperado As String = dir & "\[original].pm7"
            modFileManager.CopiarArchivo(modVarTypes.archivo_original, recuperado)
            Assert.Equal("version inicial", File.ReadAllText(modFileManager.RutaLocal(recuperado)))
        Finally
            modVarTypes.directorio_copias_seguridad = copias_antes
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
