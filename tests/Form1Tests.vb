' Each test starts the SQL Server stand-in on a free port, drives Form1 as a person would, and
' closes each message box it opens, noting its caption.
Public Class Form1Tests
    Private ReadOnly Server As String = "127.0.0.1," & New SqlServerStandIn("sa", "server").Start(0)
    Private ReadOnly Captions As New List(Of String)

    Private Function Catalog(ByVal Database As String) As String
        Return "data source=" & Server & ";User ID=sa;Password=server;initial catalog=" & Database
    End Function

    ' Shows Form1 with the given fields, clicks the button and returns the form once it is done.
    Private Function Click(ByVal Button As String, ByVal ParamArray Fields() As String) As Form1
        Dim form As New Form1
        form.Show()
        form.Controls("TxtServerName").Text = Server
        For i As Integer = 0 To Fields.Length - 1 Step 2
            form.Controls(Fields(i)).Text = Fields(i + 1)
        Next
        WhileClosingBoxes(Sub() CType(form.Controls(Button), Button).PerformClick())
        Return form
    End Function

    Private Sub WhileClosingBoxes(ByVal Job As Action)
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        If TypeOf open IsNot Form1 Then
                                            Captions.Add(open.Text)
                                            open.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Try
            Job()
        Finally
            closer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ConnectChecksTheLogin()
        Dim form As Form1 = Click("BtnConnect", "TxtPassword", "wrong")
        Assert.Equal({"Allert"}, Captions)
        Assert.True(form.Controls("BtnConnect").Enabled)

        Captions.Clear()
        form = Click("BtnConnect")
        Assert.Empty(Captions)
        Assert.False(form.Controls("BtnConnect").Enabled)
    End Sub
End Class
