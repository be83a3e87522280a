Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Configuration
Imports System.Data.SqlClient
''' <summary>
''' Lists the ten newest active threads with reply counts and links to the new-thread form.
''' </summary>
Public Class discussionforum
    Inherits System.Web.UI.Page
    Dim Dbcon As New SqlConnection

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dbcon = New SqlConnection(ConfigurationSettings.AppSettings("ConStringSql"))

        ' Queries only on first load; postbacks do not reload the grid.
        If Page.IsPostBack = False Then
            'Give a Message that a New thread has been added successfully
            If Request.Params("msg") = "add" Then
                LblMsg.Text = "New Discussion Forum has been added successfully !"
                loadthreads()
            Else
                loadthreads()
            End If
        End If
    End Sub

    Sub loadthreads()
        Dim Forumdap As SqlDataAdapter
        Dim threadds As New DataSet

        ' Only status=1 threads, newest first. The LEFT JOIN keeps threads without replies, and
        ' COUNT of c.Thread_Id skips their nulls, so 3 detail rows give Replies 3 and none give 0.
        Forumdap = New SqlDataAdapter("SELECT Top 10 m.thread_id,m.Posted_Date AS Posted_Date, m.Thread_Title AS Thread_Title, COUNT(c.Thread_Id) " & _
                                      "AS Replies FROM Tbl_Discussion_Master m LEFT OUTER JOIN Tbl_Discussion_Detail c ON m.Thread_Id = c.Thread_Id Where m.status=1" & _
                                      " GROUP BY m.thread_Id,m.Posted_Date, m.Thread_Title Order by m.Posted_Date Desc", Dbcon)
        Dbcon.Open()
        Try
            Forumdap.Fill(threadds, "Forum")
        Finally
            Dbcon.Close()
        End Try

        If threadds.Tables("Forum").Rows.Count <> 0 Then

            For Each row As DataRow In threadds.Tables("Forum").Rows
                ' Titles are HTML-encoded here before binding, so encoding them again in the grid
                ' would show "&" as "&amp;".
                If Not row.IsNull("Thread_Title") Then
                    row("Thread_Title") = Server.HtmlEncode(row("Thread_Title").ToString())
                End If
            Next

            DGforum.DataSource = threadds
            DGforum.DataBind()

        Else
            ' With no rows the grid is left unbound and only this label shows.
            lblmsg1.Visible = True
            lblmsg1.Text = "No Disscussions"

        End If
    End Sub

    Private Sub DGforum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGforum.SelectedIndexChanged

    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Response.Redirect("media.aspx")

    End Sub

    ''' <summary>
    ''' Runs once for every grid item, so Session("subj") ends up holding the Cells(1) text of the
    ''' last item bound.
    ''' </summary>
    Private Sub DGforum_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGforum.ItemDataBound
        Session("subj") = e.Item.Cells(1).Text


    End Sub
End Class
