''' <summary>
''' La DataGrid de Mono guarda su estilo (el ancho que fija BindearGrilla) en el lugar 9 de su
''' ViewState y al volver lo lee como la lista de columnas generadas, así que todo postback de dg1
''' falla. El ancho ya vuelve con el propio ViewState del control, por lo que ese lugar se descarta.
''' </summary>
Public Class Grilla
    Inherits DataGrid

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        CType(savedState, Object())(9) = Nothing
        MyBase.LoadViewState(savedState)
    End Sub
End Class
