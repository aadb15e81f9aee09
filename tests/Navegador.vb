''' <summary>
''' Recorre el sitio que arranca ./run.sh como lo hace un navegador: GET, y postbacks que devuelven
''' los campos ocultos de la página, __EVENTTARGET y la cookie de sesión.
''' </summary>
Public Class Navegador
    Public Const Sitio As String = "http://127.0.0.1:8088/"
    Private ReadOnly cliente As New Http.HttpClient(New Http.HttpClientHandler With {.CookieContainer = New CookieContainer})
    Public Html As String
    Public Respuesta As Http.HttpResponseMessage

    Public Function Abrir(pagina As String) As String
        Return Leer(cliente.GetAsync(Sitio & pagina).Result)
    End Function

    ''' <summary>Hace click en el control con ese nombre, con el texto de búsqueda dado.</summary>
    Public Function Click(control As String, Optional buscar As String = "") As String
        Dim campos = Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""").
            ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        campos("__EVENTTARGET") = control
        campos("txtBuscar") = buscar
        Dim accion = WebUtility.HtmlDecode(Regex.Match(Html, "<form method=""post"" action=""([^""]+)""").Groups(1).Value)
        Return Leer(cliente.PostAsync(Sitio & accion, New Http.FormUrlEncodedContent(campos)).Result)
    End Function

    ''' <summary>El control del link con ese texto, como el pager o los encabezados de la grilla.</summary>
    Public Function Link(texto As String) As String
        Return Regex.Match(Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)""[^>]*>" & Regex.Escape(texto) & "</a>").Groups(1).Value
    End Function

    ''' <summary>La columna dada de cada fila de datos de la grilla.</summary>
    Public Function Filas(Optional columna As Integer = 1) As String()
        Return Regex.Matches(Html, "<tr>\s*<td>([^<]*)</td><td>([^<]*)</td>").Select(Function(m) m.Groups(columna).Value).ToArray()
    End Function

    Public Function Etiqueta(id As String) As String
        Return Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Private Function Leer(r As Http.HttpResponseMessage) As String
        Respuesta = r
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Html = r.Content.ReadAsStringAsync().Result
        Return Html
    End Function
End Class
