Imports System.Data.Odbc
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the tests: resets the stand-in database to stubs/db/schema.sql, answers every message
''' box (OK unless an answer is queued) and records its text, and reaches the form's controls by name.
''' </summary>
Public MustInherit Class UiTest
    Implements IDisposable

    ''' <summary>
    ''' Message box texts in the order the watcher met them; nothing clears the list except a test
    ''' that calls Clear itself, so assertions see every box shown since the constructor.
    ''' </summary>
    Protected ReadOnly Texts As New List(Of String)
    ''' <summary>
    ''' Answers given to message boxes first in, first out; once the queue is empty each further box
    ''' gets OK, so a test queues only the non-OK answers, in the order the boxes will appear.
    ''' </summary>
    Protected ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>
    ''' A Windows Forms timer, so Tick runs only while the UI thread pumps messages, as it does
    ''' inside a modal box's own loop or in Application.DoEvents; a box shown during a button click
    ''' is therefore answered before that click returns.
    ''' </summary>
    Private WithEvents Watcher As New Timer With {.Interval = 50}
    ''' <summary>
    ''' The test's own connection for setup and checks, separate from whatever connection the form
    ''' code opens; Dispose closes it.
    ''' </summary>
    Private ReadOnly Conn As OdbcConnection

    ''' <summary>
    ''' Runs before every test: logs in, sets the globals the form code reads, then reloads
    ''' schema.sql so each test starts from the same data.
    ''' </summary>
    Protected Sub New()
        Dim strLogin As String = ""
        ' If the login value cannot be read the test fails here, before any form exists.
        Assert.True(GF_LoginRedaer(strLogin))
        gstr_UserName = strLogin
        gstr_Pass = strLogin & SET_PASS
        gstrPCName = "ShopChange_Tool"
        ' Uses the DSN named by clsDB's constant and the user and password just stored in the
        ' globals.
        Conn = New OdbcConnection("DSN=" & clsDB.CS_DATA_SOURCE_SQLSERVER & ";UID=" & gstr_UserName & ";PWD=" & gstr_Pass)
        Conn.Open()
        ' The schema is found in the db folder beside the directory that SHOPCHANGE_DRIVE_C names.
        Dim schema = IO.Path.Combine(Environment.GetEnvironmentVariable("SHOPCHANGE_DRIVE_C"), "..", "db", "schema.sql")
        ' A statement ends at a semicolon that is directly followed by a line feed, so a semicolon
        ' in the middle of a line stays inside its statement.
        For Each stmt In IO.File.ReadAllText(schema).Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Pieces that hold only whitespace, such as whatever follows the last statement, are
            ' not sent.
            If stmt.Trim() <> "" Then Exec(stmt)
        Next
        ' The timer starts last, so only boxes raised by the test body are recorded.
        Watcher.Start()
    End Sub

    ''' <summary>
    ''' Finds the open form whose type is named MessageBoxForm, reads its private msgbox_text by
    ''' reflection, and sets DialogResult, which ends its modal loop; a box whose DialogResult is
    ''' already set is skipped so it is not recorded twice.
    ''' </summary>
    Private Sub Watcher_Tick(sender As Object, e As EventArgs) Handles Watcher.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None Then
                Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                ' Only one box is handled per tick; a box opened after it waits for the next tick.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' ODBC parameters are positional, matched to the ? markers in order, so every parameter gets
    ''' the same name and only the order of values counts.
    ''' </summary>
    Private Function Command(sql As String, values() As Object) As OdbcCommand
        Dim cmd As New OdbcCommand(sql, Conn)
        For Each v In values
            cmd.Parameters.AddWithValue("p", v)
        Next
        Return cmd
    End Function

    Protected Sub Exec(sql As String, ParamArray values() As Object)
        Using cmd = Command(sql, values)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' ExecuteScalar yields the first column of the first row; callers convert it with CInt or
    ''' CLng.
    ''' </summary>
    Protected Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using cmd = Command(sql, values)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Every job is expected to release its locks, so the tests compare this count with zero after
    ''' a clean run.
    ''' </summary>
    Protected Function LockCount() As Long
        Return CLng(Scalar("SELECT COUNT(*) FROM TblRockInfo"))
    End Function

    ''' <summary>The distinct shop IDs that a customer has across every Tbl table with ClientID and a shop column.</summary>
    Protected Function Shops(clientId As Integer) As List(Of Integer)
        ' Lists every table in the current schema that has a ClientID column and a ShopID or
        ' Shop_ID column; a table with both shop columns yields two SELECTs.
        Dim parts As New List(Of String)
        Using cmd = Command("SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND COLUMN_NAME IN (?, ?) AND TABLE_NAME IN (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND COLUMN_NAME = ?)", {"ShopID", "Shop_ID", "ClientID"})
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    parts.Add("SELECT " & rd.GetString(1) & " FROM " & rd.GetString(0) & " WHERE ClientID = ?")
                End While
            End Using
        End Using
        Dim result As New List(Of Integer)
        ' Each SELECT has one ?, so the client ID is repeated once per part; UNION drops
        ' duplicates, so a customer in shop 1 in every table gives {1}, while a half-moved one
        ' would give two IDs.
        Using cmd = Command(String.Join(" UNION ", parts), Enumerable.Repeat(Of Object)(clientId, parts.Count).ToArray())
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    result.Add(rd.GetInt32(0))
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>Creates and shows the main window; its Load runs against the stand-in database.</summary>
    Protected Function OpenMain() As frm_Main
        ' Load runs inside Show; DoEvents then handles queued messages so the form is settled
        ' before the test reads it.
        Dim f As New frm_Main
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Protected Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' ControlCollection looks only at the form's direct children, so a control inside a
        ' container is not found by name.
        Return CType(f.Controls(name), T)
    End Function

    ''' <summary>Raises a control's event the way Windows Forms does, through its protected On... method.</summary>
    Protected Shared Sub Raise(c As Control, method As String, args As EventArgs)
        ' The overload is picked by name and by the exact runtime type of args, so the argument
        ' object must match the On... method's parameter type.
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(c, {args})
    End Sub

    ''' <summary>Types a customer code and presses 顧客追加.</summary>
    Protected Shared Sub AddClient(f As Form, code As String)
        Ctl(Of TextBox)(f, "txt_ClientCD").Text = code
        ' PerformClick runs the Click handler synchronously, including any boxes it shows.
        Ctl(Of Button)(f, "btn_ClientSet").PerformClick()
    End Sub

    ''' <summary>A mouse click on a grid row.</summary>
    Protected Shared Sub ClickRow(grid As DataGridView, row As Integer)
        ' The current cell is set first so handlers that read the current row see the clicked one;
        ' the args describe a single left click.
        grid.CurrentCell = grid.Rows(row).Cells("col_ClientCD")
        Raise(grid, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(5, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The watcher stops first so no tick runs while forms are torn down; ToList copies the
        ' open forms because disposing one removes it from Application.OpenForms.
        Watcher.Dispose()
        For Each f In Application.OpenForms.OfType(Of frm_Main).ToList()
            f.Dispose()
        Next
        Conn.Dispose()
    End Sub
End Class
