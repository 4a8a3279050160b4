' Builds an application database on a SQL Server from SQL scripts embedded in the assembly, driven
' by a Windows form. Connection strings come from the form's text boxes: one targets master for
' the connect test, the existence check and CREATE DATABASE, and the other targets the named
' database for the scripts. The create button calls AddDBTable, which checks sys.databases,
' creates the database, then runs the table, function, view and stored-procedure scripts in that
' order, each split on '$' into separate batches. Every statement opens and disposes its own
' connection through the shared helpers, which show command errors in a message box instead of
' throwing.
Imports System.Data.SqlClient
Imports System.IO

Public Class Form1

#Region "Globals"

#Region "Connections"
    ''' <summary>
    ''' CInt throws if the timeout box does not hold a whole number, so every script call fails
    ''' before connecting in that case.
    ''' </summary>
    Private Function PastaConnectionString() As String
        Return String.Format("data source={0};User ID={1};Password={2};initial catalog={3};Connect Timeout={4}", _
                             TxtServerName.Text.Trim, _
                             TxtUserID.Text.Trim, _
                             TxtPassword.Text.Trim, _
                             TxtDBName.Text.Trim, _
                             CInt(TxtConnectionTimeout.Text.Trim))
    End Function
    ''' <summary>
    ''' With CheckDB True the timeout is fixed at 30 seconds and the timeout box is never parsed, so
    ''' a bad value there cannot block the connect test.
    ''' </summary>
    Private Function MasterConnectionString(Optional ByVal CheckDB As Boolean = False) As String
        Dim DBName As String = "Master"
        Return String.Format("data source={0};User ID={1};Password={2};initial catalog={3};Connect Timeout={4}", _
                             TxtServerName.Text.Trim, _
                             TxtUserID.Text.Trim, _
                             TxtPassword.Text.Trim, _
                             DBName, _
                             If(CheckDB = True, 30, CInt(TxtConnectionTimeout.Text.Trim)))
    End Function
#End Region

#Region "Buttons"

    ''' <summary>
    ''' Opening and closing a master connection is the whole test; the button is disabled only after
    ''' a successful open.
    ''' </summary>
    Private Sub BtnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConnect.Click
        Dim cn As New SqlConnection(Me.MasterConnectionString(True))
        Try
            cn.Open()
            BtnConnect.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Allert")
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
            cn.Dispose()
        End Try
    End Sub
#End Region

#End Region

#Region "DB"

    ''' <summary>
    ''' The resource is looked up as the assembly name, a dot, then Name, so "Tables.txt" must be
    ''' embedded under that exact name. A missing resource makes the reader constructor throw, and
    ''' the message is shown before rethrowing.
    ''' </summary>
    Private Function GetSql(ByVal Name As String) As String
        Try
            Dim Assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim strm As Stream = Assem.GetManifestResourceStream(Assem.GetName.Name & "." & Name)
            Using str As New StreamReader(strm)
                Return str.ReadToEnd
            End Using
        Catch ex As Exception
            MsgBox("In GetSQL: " & ex.Message)
            Throw ex
        End Try
    End Function
    Protected Function AddDBTable(ByVal strDBName As String) As Boolean
        Try
            ' Doubling quotes keeps a name such as a'b inside the literal, and doubling ']' turns
            ' a]b into [a]]b] for the DDL statements.
            Dim strCheck As String = String.Format("select Count(*) from sys.databases where name ='{0}'", Replace(strDBName, "'", "''"))
            Dim strQuotedName As String = "[" & Replace(strDBName, "]", "]]") & "]"
            Dim intCheck As Integer = 0
            ' Any failure here leaves intCheck at 0, including ExecuteScalar returning an empty
            ' string after a command error, so creation is attempted anyway.
            Try
                intCheck = CInt(ExecuteScalar(strCheck, MasterConnectionString))
            Catch ex As Exception
            End Try
            If intCheck <> 0 Then
                MessageBox.Show("بانك اطلاعاتي نرم‌افزار موجود است و امکان ساخت مجدد آن وجود ندارد.", "هشدار", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.RtlReading)
            Else
                If ExecuteSqlStr("CREATE DATABASE " & strQuotedName & " COLLATE SQL_Latin1_General_CP1256_CI_AS", MasterConnectionString) = True Then
                    ' The scripts run in this fixed order against the new database. A failed batch
                    ' is shown but does not stop later batches, and the method still returns True.
                    RunSplitedSql(GetSql("Tables.txt"), "$"c, PastaConnectionString)
                    RunSplitedSql(GetSql("Functions.txt"), "$"c, PastaConnectionString)
                    RunSplitedSql(GetSql("Views.txt"), "$"c, PastaConnectionString)
                    RunSplitedSql(GetSql("Sps.txt"), "$"c, PastaConnectionString)
                    ' Runs against master because it alters the database by name rather than the
                    ' current one.
                    ExecuteSqlStr("ALTER DATABASE " & strQuotedName & " SET RECOVERY SIMPLE WITH NO_WAIT", MasterConnectionString)
                Else
                    ' ExecuteSqlStr has shown why CREATE DATABASE failed.
                    Return False
                End If
            End If
            ' Shown on every other path that does not throw, including when the database
            ' already existed.
            MessageBox.Show("Create Database Finished.", "Successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        Catch ex As Exception
            MsgBox("In exception handler: " & ex.Message)
            Throw ex
        End Try
    End Function
    Protected Sub RunSplitedSql(ByVal Textfile As String, ByVal SpliterCharacter As Char, ByVal ConnectionString As String)
        ' A '$' anywhere in a script splits it, even inside a string literal. A trailing '$'
        ' leaves an empty piece that is still sent on.
        Dim SplitBySpliterCharacter() As String = Textfile.Split(SpliterCharacter)
        For Each Item As String In SplitBySpliterCharacter
            ExecuteSqlStr(Item, ConnectionString)
        Next Item
    End Sub

#Region "Buttons"

    Private Sub BtnCreateDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCreateDB.Click
        ' Left enabled when AddDBTable threw or could not create the database.
        If Me.AddDBTable(TxtDBName.Text.Trim) Then BtnCreateDB.Enabled = False
    End Sub
#End Region

    ''' <summary>
    ''' True only when the command ran. Command errors are shown and give False, but a failed Open
    ''' propagates to the caller after the Finally block disposes the connection.
    ''' </summary>
    Public Shared Function ExecuteSqlStr(ByVal sqlstr As String, ByVal Connection As String) As Boolean
        Dim ret As Boolean = False
        Dim cn As New SqlClient.SqlConnection(Connection)
        Try
            cn.Open()
            Dim cm As New SqlClient.SqlCommand(sqlstr, cn)
            Try
                cm.ExecuteNonQuery()
                ret = True
            Catch ex As Exception
                MsgBox("In exception handler: " & ex.Message)
            End Try
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
            cn.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text, or an empty string when the command
    ''' fails.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal sqlstr As String, ByVal Connection As String) As String
        Dim Val As String = String.Empty
        Dim cn As New SqlClient.SqlConnection(Connection)
        Try
            cn.Open()
            Dim cm As New SqlClient.SqlCommand(sqlstr, cn)
            cm.CommandType = CommandType.Text
            Try
                Val = CStr(cm.ExecuteScalar())
            Catch ex As Exception
                MsgBox("In exception handler: " & ex.Message)
            End Try
        Finally
            If cn.State <> ConnectionState.Closed Then cn.Close()
            cn.Dispose()
        End Try
        Return Val
    End Function

#End Region

End Class
