Imports Xunit

Public Class RecursosTests

    ' Every form of the program builds its controls from its designer, resources included
    ' (images, icons, the grids' column sets), without a missing-resource error.
    <Fact>
    Public Sub Cada_formulario_lee_sus_recursos()
        IniciarTrasLicencia("/z")
        Dim fallos As New List(Of String)
        EnUI(Sub()
                 For Each tipo In GetType(clsPMTv8).Assembly.GetTypes().Where(Function(t) GetType(Form).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
                     Try
                         Using f As Form = CType(Activator.CreateInstance(tipo), Form)
                         End Using
                     Catch ex As Exception
                         Dim causa As Exception = ex
                         Do While causa.InnerException IsNot Nothing
                             causa = causa.InnerException
                         Loop
                         fallos.Add(tipo.Name & ": " & causa.GetType.Name & " " & causa.Message)
                     End Try
                 Next
             End Sub)
        Assert.Empty(fallos)
    End Sub

    ' The grids take their column sets from their resources, with the columns the code
    ' addresses by name.
    <Fact>
    Public Sub Las_rejillas_tienen_las_columnas_que_usa_el_codigo()
        IniciarTrasLicencia("/z")
        EnUI(Sub()
                 Using f As New frmGrid1
                     For Each nombre In {"codigo", "ud", "textocorto", "cant_tipo", "precio", "imp_tipo", "cant_real", "imp_real", "idx", "hijo"}
                         Assert.NotNull(f.FlexGrid.Cols(nombre))
                     Next
                     Assert.Equal(2, f.FlexGrid.Rows.Fixed)
                 End Using
             End Sub)
    End Sub
End Class
