''' <summary>
''' Drives the site over HTTP through Navegador, as a browser would: the first page, sorting and
''' paging, search, Excel export and the links back to the totals. The expected counts and names
''' depend on the data already loaded in the database the site reads. For the CE exposition these
''' are 12 accredited entries, with the first 10 on page one. SG has 3.
''' </summary>
Public Class SitioTests
    ''' <summary>
    ''' xUnit builds a new SitioTests for each test, so each test starts with its own Navegador,
    ''' cookie container and session.
    ''' </summary>
    Private ReadOnly n As New Navegador

    <Fact>
    Public Sub WebForm1MuestraSuFormulario()
        Assert.Contains("<form method=""post"" action=""WebForm1.aspx"" id=""Form1"">", n.Abrir("WebForm1.aspx"))
    End Sub

    <Fact>
    Public Sub DefaultMuestraElTotalDeComercioExterior()
        n.Abrir("default.aspx")
        Assert.Equal("12", n.Etiqueta("lblCantidadCE"))
    End Sub

    <Theory>
    <InlineData("CE", "12", "#0999BE", "images_ce/expocomex.jpg", "Clarín")>
    <InlineData("SG", "3", "#C70170", "images_sg/logo.sign.vertical.jpg", "Gráfica Hoy")>
    Public Sub DetalleListaLosAcreditadosDeCadaExposicion(expo As String, cantidad As String, color As String, logo As String, primero As String)
        n.Abrir("detalle_totales.aspx?expo=" & expo)
        Assert.Equal(cantidad, n.Etiqueta("lblCantidadAcreditados"))
        Assert.Contains("<tr style=""background-color:" & color & ";color:White;"">", n.Html)
        Assert.Contains(logo & """", n.Html)
        Assert.Equal(primero, n.Filas().First())
        ' Pages hold 10 rows, so CE shows Min(10, 12) = 10 rows and SG shows Min(10, 3) = 3.
        Assert.Equal(Math.Min(10, CInt(cantidad)), n.Filas().Length)
    End Sub

    <Fact>
    Public Sub PaginarMuestraLaSegundaPagina()
        n.Abrir("detalle_totales.aspx?expo=CE")
        ' This copy has the page's HTML but an empty cookie container, so its postback carries no
        ' session. It must still reach page two, so the paging state has to come back from the
        ' posted hidden fields.
        Dim sinSesion As New Navegador With {.Html = n.Html} ' la misma página cuando su sesión ya venció
        n.Click(n.Link("&gt;"))
        ' Of the 12 CE rows, 10 are on page one, which leaves these 2 for page two.
        Assert.Equal({"TN", "Télam"}, n.Filas())
        Assert.Equal("12", n.Etiqueta("lblCantidadAcreditados"))
        sinSesion.Click(sinSesion.Link("&gt;"))
        Assert.Equal({"TN", "Télam"}, sinSesion.Filas())
    End Sub

    <Fact>
    Public Sub OrdenarPorColumnaSeMantieneAlPaginar()
        n.Abrir("detalle_totales.aspx?expo=CE")
        n.Click(n.Link("Nombre"))
        Assert.Equal({"Ana", "Bruno", "Carla"}, n.Filas(2).Take(3))
        n.Click(n.Link("&gt;"))
        Assert.Equal({"Tomás", "Zoe"}, n.Filas(2))
    End Sub

    <Fact>
    Public Sub BuscarIgnoraMayusculasYVuelveALaPrimeraPagina()
        n.Abrir("detalle_totales.aspx?expo=CE")
        n.Click(n.Link("&gt;"))
        ' The search is posted from page two. A single match only shows if the page index goes
        ' back to the first page.
        n.Click("lbBuscar", "ÁMBITO")
        Assert.Equal({"Diario Ámbito"}, n.Filas())
        Assert.Equal("1", n.Etiqueta("lblCantidadAcreditados"))
        ' Zoe appears in the second column (see the sort test), yet the row found is Revista
        ' Comex, so the search also looks at that column.
        n.Click("lbBuscar", "zoe")
        Assert.Equal({"Revista Comex"}, n.Filas())
    End Sub

    <Fact>
    Public Sub BuscarEnBlancoRecargaLaListaCompleta()
        n.Abrir("detalle_totales.aspx?expo=CE")
        n.Click("lbBuscar", "clarín")
        n.Click("lbBuscar", "  ")
        Assert.Equal("12", n.Etiqueta("lblCantidadAcreditados"))
        Assert.Equal(10, n.Filas().Length)
    End Sub

    <Fact>
    Public Sub ExportarAExcelLlevaTodasLasFilas()
        n.Abrir("detalle_totales.aspx?expo=CE")
        n.Click("lbExportar")
        Assert.Equal("application/vnd.ms-excel", n.Respuesta.Content.Headers.ContentType.MediaType)
        Assert.Equal(13, n.Filas().Length) ' el encabezado y las 12 filas, no sólo las 10 de la página
        Assert.Contains("Télam", n.Filas())
        Assert.DoesNotContain("<form", n.Html)
    End Sub

    <Theory>
    <InlineData("LinkButton1")>
    <InlineData("LinkButton2")>
    Public Sub VolverLlevaAlTotal(boton As String)
        n.Abrir("detalle_totales.aspx?expo=SG")
        n.Click(boton)
        ' HttpClient follows the redirect, so RequestUri is the URL of the final page, not the one
        ' posted.
        Assert.EndsWith("/default.aspx", n.Respuesta.RequestMessage.RequestUri.AbsolutePath)
        Assert.Equal("12", n.Etiqueta("lblCantidadCE"))
    End Sub
End Class
