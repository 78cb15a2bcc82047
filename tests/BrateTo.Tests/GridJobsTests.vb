Imports System.IO
Imports Xunit

''' <summary>
''' Checks frmGrid1 against a budget built directly through clsPMTv8, with no UI involved in
''' creating it.
''' </summary>
Public Class GridJobsTests

    ''' <summary>
    ''' A new budget in dir, made through clsPMTv8, with chapter C01 holding the item P01 (m3 at
    ''' 12.5); it becomes the open budget (pmt). Ids by code.
    ''' </summary>
    Private Function NuevoPresupuesto(ByVal dir As String) As Dictionary(Of String, Long)
        Dim ids As New Dictionary(Of String, Long)
        Dim ruta As String = Path.Combine(dir, "Obra.pm7")
        pmt = New clsPMTv8(ruta, ruta)
        Dim datos(,) As String = {{"C01", "Movimiento de tierras", "", ""}, {"P01", "Excavación en zanja", "m3", "C01"}}
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim id As Long = pmt.CrearNuevoConcepto()
            Dim c As clsConcepto = pmt.Concepto(id)
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", datos(i, 1))
            c.SetDataString("ud", datos(i, 2))
            c.SetDataBoolean("esCap", datos(i, 3) = "")
            ' Only items get a price; chapter C01 is left without one.
            If datos(i, 3) <> "" Then c.SetDataDecimal("precio", 12.5D)
            ' Each concept is committed before its line is made under the parent.
            pmt.UpdateDataSet("Conceptos")
            ids(datos(i, 0)) = id
            ' P01 finds C01's id stored by the previous iteration, so a parent must come before
            ' its children in datos.
            Dim padre As Long = If(datos(i, 3) = "", 0, ids(datos(i, 3)))
            pmt.CrearNuevaPartida(padre, id, 1)
            pmt.UpdateDataSet("Descomposiciones")
        Next
        Return ids
    End Function

    ' The budget grid shows the chapters at the root and the items inside a chapter.
    <Fact>
    Public Sub Rejilla_muestra_capitulos_y_partidas_del_presupuesto()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 NuevoPresupuesto(dir)
                 Dim rejilla = Formas.frmGrid1
                 rejilla.Show()
                 Dim g = rejilla.FlexGrid
                 ' The test reads the first budget row at grid row 2.
                 Assert.Equal("C01", g.GetDataDisplay(2, "codigo"))
                 Assert.Equal("Movimiento de tierras", g.GetDataDisplay(2, "textocorto"))
                 g.Select(2, g.Cols("codigo").Index, True)
                 ' Going down on C01 refills the same grid with C01's contents, so row 2 now shows
                 ' P01.
                 rejilla.BajarNivel()
                 Assert.Equal("P01", g.GetDataDisplay(2, "codigo"))
                 Assert.Equal("Excavación en zanja", g.GetDataDisplay(2, "textocorto"))
                 ' GetData reads the raw cell value, so the 12.5 price is compared without display
                 ' formatting.
                 Assert.Equal(12.5D, CDec(g.GetData(2, "precio")))
                 rejilla.Close()
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' Text typed in a cell of the grid is saved to the budget's concept (AfterEdit).
    <Fact>
    Public Sub Edicion_de_una_celda_llega_al_presupuesto()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = NuevoPresupuesto(dir)
                 Dim rejilla = Formas.frmGrid1
                 rejilla.Show()
                 Dim g = rejilla.FlexGrid
                 Dim col As Integer = g.Cols("textocorto").Index
                 g.Select(2, col, True)
                 ' StartEditing must succeed for the typed text to go through the grid's edit
                 ' path; FinishEditing then commits it.
                 Assert.True(g.StartEditing(2, col, ChrW(0)))
                 g.Editor.Text = "Excavaciones"
                 g.FinishEditing()
                 rejilla.Close()
                 ' The path is read before Cerrar. Reopening from the file proves the edit was
                 ' written to disk, not just held in memory.
                 Dim ruta As String = pmt.rutaPresupuesto
                 pmt.Cerrar()
                 pmt = New clsPMTv8(ruta, ruta)
                 Assert.Equal("Excavaciones", pmt.Concepto(ids("C01")).GetDataTextoCorto)
                 pmt.Cerrar()
             End Sub)
    End Sub

End Class
