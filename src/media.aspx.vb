Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports System.Configuration
Imports System.Data.SqlClient
''' <summary>
''' Form for starting a new discussion thread.
''' </summary>
Public Class media
    Inherits System.Web.UI.Page
    Dim dbcon As New SqlConnection

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not modify it using the code editor.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

    End Sub

    ''' <summary>
    ''' Returns to the thread list without saving anything.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("discussionforum.aspx")
    End Sub

    ''' <summary>
    ''' Saves the new thread, then sends the visitor back to the list.
    ''' </summary>
    Private Sub BtnPostMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPostMsg.Click
        'This Event Gets the User Entered Fields and Inserted Into the  DataBase
        Dim strDate As String
        Dim strsql As String
        Dim InsertCmd As SqlCommand
        Try
            dbcon = New SqlConnection(ConfigurationSettings.AppSettings("ConStringSql"))

            ' Only today's date goes in, as yyyy-MM-dd text, so the list's text sort is newest first.
            strDate = DateTime.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            'this statement gives the syntax i.e the field to be inserted and the result found in a form
            strsql = String.Format("insert into Tbl_Discussion_Master (Posted_Date, Posted_By, Thread_Title, " & _
                                   "Thread_Description, Status,UserName,Location )values(@PostedDate,  " & _
                                   "@PostedBy, " & _
                                   "@ThreadTitle, " & _
                                   "@ThreadDesc ,1," & _
                                   "@UserName," & _
                                   "@Location) ")
            'execute the syntax
            dbcon.Open()
            InsertCmd = New SqlCommand(strsql, dbcon)
            InsertCmd.Parameters.AddWithValue("@PostedDate", strDate)
            ' The e-mail goes into Posted_By and the visitor's name into UserName.
            InsertCmd.Parameters.AddWithValue("@PostedBy", TxtEmail.Text)
            InsertCmd.Parameters.AddWithValue("@ThreadTitle", TxtThreadTitle.Text)
            InsertCmd.Parameters.AddWithValue("@ThreadDesc", TxtThreadDesc.Text)
            InsertCmd.Parameters.AddWithValue("@UserName", TxtName.Text)
            InsertCmd.Parameters.AddWithValue("@Location", TxtLocation.Text)
            'The ExecuteNonQuery Method is Executes the sql statements To Insert fields into the dataBase .
            InsertCmd.ExecuteNonQuery()
            InsertCmd.Dispose()
            dbcon.Close()
            LblMsg.Visible = True
            LblMsg.Text = " Your Discussion has posted Succesfully"
            ' msg=add makes the list page show its confirmation message.
            Response.Redirect("discussionforum.aspx?msg=add")

        Catch ex As Exception
            ' Any failure keeps the visitor on the form and shows the exception text.
            LblMsg.Visible = True
            LblMsg.Text = ex.Message
        Finally
            dbcon.Close()
        End Try
    End Sub
End Class
