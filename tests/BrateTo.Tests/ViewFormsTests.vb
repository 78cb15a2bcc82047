Imports System.IO
Imports Xunit

Public Class ViewFormsTests

    ''' <summary>
    ''' A new budget in dir with chapter C01 holding MO01 (labour), MQ01 (machinery) and MT01
    ''' (materials), and chapter C02 holding MT02; it becomes the open budget (pmt). Ids by code.
    ''' </summary>
    Private Function NuevoPresupuesto(ByVal dir As String) As Dictionary(Of String, Long)
        Dim ids As New Dictionary(Of String, Long)
        Dim ruta As String = Path.Combine(dir, "Obra.pm7")
        pmt = New clsPMTv8(ruta, ruta)
        Dim datos(,) As String = {{"C01", "", ""}, {"MO01", "1", "C01"}, {"MQ01", "2", "C01"}, {"MT01", "3", "C01"}, {"C02", "", ""}, {"MT02", "3", "C02"}}
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim id As Long = pmt.CrearNuevoConcepto()
            Dim c As clsConcepto = pmt.Concepto(id)
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", "Concepto " & datos(i, 0))
            c.SetDataBoolean("esCap", datos(i, 2) = "")
            If datos(i, 1) <> "" Then c.SetDataString("tipo", datos(i, 1))
            pmt.UpdateDataSet("Conceptos")
            ids(datos(i, 0)) = id
            Dim padre As Long = If(datos(i, 2) = "", 0, ids(datos(i, 2)))
            pmt.CrearNuevaPartida(padre, id, pmt.Concepto(padre).Descomposicion.numeroHijos + 1)
            pmt.UpdateDataSet("Descomposiciones")
        Next
        Return ids
    End Function

    Private Function Codigos(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of String)
        Dim lista As New List(Of String)
        For f As Integer = 1 To grid.Rows.Count - 1
            lista.Add(grid.GetDataDisplay(f, "codigo"))
        Next
        Return lista
    End Function

    ' The special view lists the budget's concepts and its filter keeps one nature; clicks on
    ' a list of one row or none don't fail.
    <Fact>
    Public Sub Listado_de_conceptos_filtra_por_naturaleza()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 NuevoPresupuesto(dir)
                 Dim vista = Formas.frmSpecialView
                 vista.Show()
                 Assert.Equal(New String() {"C01", "C02", "MO01", "MQ01", "MT01", "MT02"}, Codigos(vista.FlexGrid).ToArray)
                 vista.cbNaturaleza.SelectedIndex = 4 ' Materiales
                 vista.tsbFiltrar.PerformClick()
                 Assert.Equal(New String() {"MT01", "MT02"}, Codigos(vista.FlexGrid).ToArray)
                 vista.cbNaturaleza.SelectedIndex = 2 ' Mano de obra
                 vista.tsbFiltrar.PerformClick()
                 Assert.Equal(New String() {"MO01"}, Codigos(vista.FlexGrid).ToArray)
                 ' A right-click on the only row selects it; on the empty list a click does nothing.
                 Dim g = vista.FlexGrid
                 Dim x As Integer = g.Cols("codigo").Left + 5, y As Integer = g.Rows(0).Bottom + 3
                 Dim raton = Sub(metodo As String, boton As MouseButtons) GetType(Control).GetMethod(metodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New MouseEventArgs(boton, If(metodo = "OnMouseMove", 0, 1), x, y, 0)})
                 raton("OnMouseMove", MouseButtons.None)
                 raton("OnMouseDown", MouseButtons.Right)
                 raton("OnMouseUp", MouseButtons.Right)
                 Assert.Equal(1, g.Row)
                 Assert.True(g.Rows(1).Selected)
                 vista.cbPadre.Text = "C02"
                 vista.tsbFiltrar.PerformClick()
                 Assert.Empty(Codigos(vista.FlexGrid))
                 raton("OnMouseDown", MouseButtons.Left)
                 raton("OnMouseUp", MouseButtons.Left)
                 raton("OnMouseDown", MouseButtons.Right)
                 raton("OnMouseUp", MouseButtons.Right)
                 vista.Close()
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' The time plan lists the chapters and stores the duration typed for one, in working days.
    <Fact>
    Public Sub Plan_de_tiempos_guarda_la_duracion_del_capitulo()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = NuevoPresupuesto(dir)
                 Dim plan = Formas.frmTimePlanning
                 plan.Show()
                 Assert.Equal(New String() {"C01", "C02"}, Codigos(plan.FlexGrid).ToArray)
                 plan.FlexGrid.Row = 2
                 plan.rbSemanas.Checked = True
                 plan.tbDuracionInicioCapitulo.Text = "3"
                 plan.Close()
                 Dim ruta As String = pmt.rutaPresupuesto
                 pmt.Cerrar()
                 pmt = New clsPMTv8(ruta, ruta)
                 Assert.Equal(15D, pmt.GetPlanTiemposDecimal(ids("C02"), "duracion_inicio"))
                 Assert.Equal(0D, pmt.GetPlanTiemposDecimal(ids("C01"), "duracion_inicio"))
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' The column widths typed in the column configuration are stored on Aceptar.
    <Fact>
    Public Sub Configuracion_de_columnas_se_guarda()
        IniciarTrasLicencia("/z")
        Dim anterior As String = GetSetting("NORNEDOR", "Settings", "config_PC", "76")
        Try
            EnUI(Sub()
                     Dim cols = Formas.frmConfigCols
                     cols.Show()
                     Assert.Equal(anterior, cols.tbPC.Text)
                     cols.tbPC.Text = "91"
                     cols.btAceptar.PerformClick()
                 End Sub)
            Assert.Equal("91", GetSetting("NORNEDOR", "Settings", "config_PC", ""))
        Finally
            SaveSetting("NORNEDOR", "Settings", "config_PC", anterior)
        End Try
    End Sub

End Class
