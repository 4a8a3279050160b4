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
        ' Fields come in name/text pairs; an odd count throws on Fields(i + 1).
        For i As Integer = 0 To Fields.Length - 1 Step 2
            form.Controls(Fields(i)).Text = Fields(i + 1)
        Next
        ' PerformClick runs the handler synchronously, so any message box it opens would block
        ' here unless the timer closes it.
        WhileClosingBoxes(Sub() CType(form.Controls(Button), Button).PerformClick())
        Return form
    End Function

    Private Sub WhileClosingBoxes(ByVal Job As Action)
        ' Tick is raised through the message loop, which a modal message box keeps pumping, so it
        ' fires every 50 ms even while Job is blocked.
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    ' Copied first because closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                                        ' Any window that is not a Form1 counts as a box;
                                        ' ScriptRunner inherits Form1, so it is skipped.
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
            ' Stopped in Finally so a failing Job leaves no timer closing windows afterwards.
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

    <Fact>
    Public Sub CreateDataBaseRunsTheScripts()
        Dim form As Form1 = Click("BtnCreateDB", "TxtDBName", "Pasta")
        Assert.Equal({"Successful"}, Captions)
        Assert.False(form.Controls("BtnCreateDB").Enabled)
        Assert.Equal("1", Form1.ExecuteScalar("select Count(*) from sys.databases where name ='Pasta'", Catalog("master")))
        For Each name As String In {"Foods", "Orders", "OrderTotal", "OrderDetails", "AddOrder"}
            Assert.Equal("1", Form1.ExecuteScalar("select Count(*) from sys.objects where name ='" & name & "'", Catalog("Pasta")))
        Next
    End Sub

    <Fact>
    Public Sub CreateDataBaseLeavesAnExistingOneAlone()
        Assert.True(Form1.ExecuteSqlStr("CREATE DATABASE [Pasta]", Catalog("master")))
        Click("BtnCreateDB", "TxtDBName", "Pasta")
        Assert.Equal({"هشدار", "Successful"}, Captions)
        Assert.Equal("0", Form1.ExecuteScalar("select Count(*) from sys.objects where name ='Foods'", Catalog("Pasta")))
    End Sub

    ' Reaches Form1's protected script runner.
    Private Class ScriptRunner
        Inherits Form1
        Public Sub Run(ByVal Script As String, ByVal Connection As String)
            RunSplitedSql(Script, "$"c, Connection)
        End Sub
    End Class

    <Fact>
    Public Sub AFailingBatchShowsItsErrorAndTheRestStillRun()
        WhileClosingBoxes(Sub()
                              Assert.True(Form1.ExecuteSqlStr("CREATE TABLE Foods (FoodID int)", Catalog("master")))
                              Assert.False(Form1.ExecuteSqlStr("CREATE TABLE Foods (FoodID int)", Catalog("master")))
                              Call New ScriptRunner().Run("CREATE TABLE Foods (FoodID int)$CREATE TABLE Orders (OrderID int)", Catalog("master"))
                          End Sub)
        Assert.Equal(2, Captions.Count)
        Assert.Equal("1", Form1.ExecuteScalar("select Count(*) from sys.objects where name ='Orders'", Catalog("master")))
    End Sub
End Class
