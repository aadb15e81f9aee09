Imports System.Data.Sql
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

''' <summary>
''' Lists accredited journalists for the fair in the "expo" query value. The list is kept in
''' Session("dsVisitantes"), so paging, sorting, searching and export reuse one fetch instead of
''' querying again.
''' </summary>
Public Class detalle_totales
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This one connection is shared by every handler. Page_Load sets its connection string on each
    ''' request, and it runs before the postback event handlers that use it.
    ''' </summary>
    Dim cn As New System.Data.SqlClient.SqlConnection
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A request without "expo" throws here, because ToString is called on Nothing. The value
        ' is trimmed but not upper-cased, so "ce" matches no case.
        Session("expo") = Request.QueryString("expo").ToString.Trim
        Dim connection_string As String
        ' Each code picks its own database plus the fair's colour and logo. Any other code leaves
        ' the connection string unset, so the first fill fails.
        Select Case Session("expo")
            Case "CE"
                connection_string = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=evlarix;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
                dg1.HeaderStyle.BackColor = Drawing.Color.FromName("#0999BE")
                dg1.HeaderStyle.ForeColor = Drawing.Color.White
                lbBuscar.ForeColor = Drawing.Color.FromName("#0999BE")
                LinkButton1.ForeColor = Drawing.Color.FromName("#0999BE")
                LinkButton2.ForeColor = Drawing.Color.FromName("#0999BE")
                imgExpo.ImageUrl = "http://www.evlarix.example/comercioexterior/images_ce/expocomex.jpg"
            Case "SG"
                connection_string = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=aolsg2006;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
                dg1.HeaderStyle.BackColor = Drawing.Color.FromName("#C70170")
                dg1.HeaderStyle.ForeColor = Drawing.Color.White
                lbBuscar.ForeColor = Drawing.Color.FromName("#C70170")
                LinkButton1.ForeColor = Drawing.Color.FromName("#C70170")
                LinkButton2.ForeColor = Drawing.Color.FromName("#C70170")
                imgExpo.ImageUrl = "http://www.evlarix.example/exposign/images_sg/logo.sign.vertical.jpg"
            Case "LK"
                connection_string = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=aollk2006;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
                dg1.HeaderStyle.BackColor = Drawing.Color.FromName("#FF5900")
                dg1.HeaderStyle.ForeColor = Drawing.Color.White
                lbBuscar.ForeColor = Drawing.Color.FromName("#FF5900")
                LinkButton1.ForeColor = Drawing.Color.FromName("#FF5900")
                LinkButton2.ForeColor = Drawing.Color.FromName("#FF5900")
                imgExpo.ImageUrl = "http://www.evlarix.example/Logistik/imglogistik/lk_logo.gif"
            Case "MT"
                connection_string = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=aolmt2006;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
                dg1.HeaderStyle.BackColor = Drawing.Color.FromName("#FE0000")
                dg1.HeaderStyle.ForeColor = Drawing.Color.White
                lbBuscar.ForeColor = Drawing.Color.FromName("#FE0000")
                LinkButton1.ForeColor = Drawing.Color.FromName("#FE0000")
                LinkButton2.ForeColor = Drawing.Color.FromName("#FE0000")
                imgExpo.ImageUrl = "http://www.evlarix.example/manutencion/images_mt/logo.jpg"
            Case "MD"
                connection_string = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=aolmd2006;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
                dg1.HeaderStyle.BackColor = Drawing.Color.FromName("#5F942A")
                dg1.HeaderStyle.ForeColor = Drawing.Color.White
                lbBuscar.ForeColor = Drawing.Color.FromName("#5F942A")
                LinkButton1.ForeColor = Drawing.Color.FromName("#5F942A")
                LinkButton2.ForeColor = Drawing.Color.FromName("#5F942A")
                imgExpo.ImageUrl = "http://www.evlarix.example/fiestatp/imgfiesta/logo%20MDT-06.jpg"
            Case "EU"
                connection_string = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=aoleu2006;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
                dg1.HeaderStyle.BackColor = Drawing.Color.FromName("#AD1117")
                dg1.HeaderStyle.ForeColor = Drawing.Color.White
                lbBuscar.ForeColor = Drawing.Color.FromName("#AD1117")
                LinkButton1.ForeColor = Drawing.Color.FromName("#AD1117")
                LinkButton2.ForeColor = Drawing.Color.FromName("#AD1117")
                imgExpo.ImageUrl = "http://www.evlarix.example/expoutilitarios/imgexpout/eu_logo.gif"
        End Select

        cn.ConnectionString = connection_string

        ' On a postback the grid is rebound from the session copy here, and the event handler then
        ' rebinds again after making its change.
        If Not IsPostBack Then
            BindearGrilla(True)
        Else
            BindearGrilla(False)
        End If
    End Sub

    ''' <summary>
    ''' Exports every row, not just the visible page, from the session copy as an HTML table sent
    ''' with the Excel content type. Page_Load has already fetched it again if the session expired.
    ''' </summary>
    Protected Sub ExportarAExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        'REALIZO UNA COPIA DEL DATAGRID, PERO SIN PAGINAR PARA 
        'LLEVAR TODOS LOS DATOS AL EXCEL
        Dim dataGridParaExportar As New DataGrid
        Dim ds As DataSet = Session("dsVisitantes")
        dataGridParaExportar.DataSource = ds.Tables(0)
        dataGridParaExportar.DataBind()

        Response.Clear()
        Response.Buffer = True
        Response.ContentType = "application/vnd.ms-excel"
        Response.Charset = ""
        Me.EnableViewState = False
        Dim oStringWriter As New System.IO.StringWriter
        Dim oHtmlTextWriter As New System.Web.UI.HtmlTextWriter(oStringWriter)
        dataGridParaExportar.RenderControl(oHtmlTextWriter)
        Response.Write(oStringWriter.ToString())
        ' Ends the response so the page's own markup is not appended after the table.
        Response.End()
    End Sub
    ''' <summary>
    ''' The page index must be set before the rebind, or the old page is drawn.
    ''' </summary>
    Sub CambioDePagina(ByVal [source] As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        'EL OBJETO E TRAE EL NUMERO DE PAGINA ACTUAL, POR LO QUE 
        'HACEMOS NUESTRO DATAGRID IGUAL A ESE NUMERO
        dg1.CurrentPageIndex = e.NewPageIndex
        'BINDEAMOS LA GRILLA
        BindearGrilla(False)
    End Sub

    ''' <summary>
    ''' The sort is kept in the session so it survives later paging and searches. The page index is
    ''' not reset.
    ''' </summary>
    Sub OrdenarGrilla(ByVal [source] As Object, ByVal e As DataGridSortCommandEventArgs)
        Session("SortExpression") = e.SortExpression 'la columna por la que se ordena
        ' Sort the default view of the dataset and rebind to the DataGrid
        BindearGrilla(False)
    End Sub

    ''' <summary>
    ''' True fetches from the stored procedure and replaces the session copy, without applying a
    ''' saved sort. False reuses the session copy with the saved sort, or fetches as True does when
    ''' the session has expired.
    ''' </summary>
    Private Sub BindearGrilla(ByVal bEsPrimeraPagina As Boolean)
        Dim ds As New DataSet
        If bEsPrimeraPagina OrElse Session("dsVisitantes") Is Nothing Then 'Trae de la base y almacena en EL OBJETO SESSION
            ' Fill opens and closes cn itself when it is closed.
            Dim da As New System.Data.SqlClient.SqlDataAdapter("spGrillaVisitantesPrensa", cn)
            da.Fill(ds)
            Session("dsVisitantes") = ds
        Else 'Trae de la Session
            ds = Session("dsVisitantes")
            If Not Session("SortExpression") Is Nothing Then
                ds.Tables(0).DefaultView.Sort = Session("SortExpression")
            End If
        End If
        dg1.DataSource = ds.Tables(0).DefaultView
        dg1.Width = Unit.Pixel(2000)
        dg1.DataBind()
        ' Counts every row in the table, not just the page. For example, 120 rows at 20 per page
        ' shows 120.
        lblCantidadAcreditados.Text = ds.Tables(0).Rows.Count.ToString()
    End Sub

    ''' <summary>
    ''' Blank text reloads the full list. Otherwise the matches replace the session copy, so paging,
    ''' sorting and export work on the filtered set until the next blank search.
    ''' </summary>
    Private Sub lbBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbBuscar.Click
        If Not txtBuscar.Text.Trim = "" Then
            Dim ds As New DataSet
            Dim strSQL As String

            Dim parametroBuscar As SqlParameter

            ' Both sides are lower-cased, so the match ignores case under any collation. A % or _
            ' typed by the user acts as a wildcard.
            strSQL = "select * from vwVisitantes where lower([Nombre de medio]) like '%' + @Buscar + '%' or lower(Nombre) like '%' + @Buscar + '%' order by [Nombre de medio]"
            parametroBuscar = New SqlParameter("@Buscar", SqlDbType.VarChar)
            parametroBuscar.Value = txtBuscar.Text.Trim.ToLower()

            Dim da As New System.Data.SqlClient.SqlDataAdapter(strSQL, cn)
            da.SelectCommand.Parameters.Add(parametroBuscar)
            da.Fill(ds)
            Session("dsVisitantes") = ds
            ' A shorter result may have fewer pages, and an out-of-range page index makes DataBind
            ' throw.
            dg1.CurrentPageIndex = 0    'Todo metido va a la pagina 0
            BindearGrilla(False)
        Else    'Si no hay nada filtra todos
            BindearGrilla(True)
        End If
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Response.Redirect("default.aspx")
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Response.Redirect("default.aspx")
    End Sub

End Class
