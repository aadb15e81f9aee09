Public Class _default
    Inherits System.Web.UI.Page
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

    ''' <summary>
    ''' Shows the second column of the first row returned by spTotalesAcreditacionPrensa. An empty
    ''' result throws on Rows(0). Fill opens and closes the connection itself.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strConexion As String = "Persist Security Info=False;User ID=" & ConfigurationManager.AppSettings("UsuarioSQL") & ";PASSWORD=" & ConfigurationManager.AppSettings("ClaveSQL") & ";Initial Catalog=evlarix;Data Source=" & ConfigurationManager.AppSettings("ServidorSQL")
        Dim sqlConexion As New System.Data.SqlClient.SqlConnection(strConexion)
        Dim dsVisitantes As New System.Data.DataSet
        Dim daVisitantes As New System.Data.SqlClient.SqlDataAdapter("spTotalesAcreditacionPrensa", sqlConexion)

        daVisitantes.Fill(dsVisitantes)
        lblCantidadCE.Text = dsVisitantes.Tables(0).Rows(0).Item(1)
    End Sub

End Class
