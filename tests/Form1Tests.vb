' 001: Form1 checks the connection that the suite's settings in this process's registry name.
<Collection("stand-ins")>
Public Class Form1Tests
    Private Const Key As String = "SOFTWARE\valvavik-Kanzleisoftware"
    Private ReadOnly standIns As StandIns

    Public Sub New(standIns As StandIns)
        Me.standIns = standIns
    End Sub

    ' Writes the last database and, where values are given, its Verbindung key.
    Private Shared Sub WriteSettings(database As String, values As String())
        Registry.CurrentUser.DeleteSubKeyTree(Key, False)
        If database Is Nothing Then Return
        Registry.CurrentUser.CreateSubKey(Key & "\datenbanken").SetValue(vbNullChar, database)
        If values Is Nothing Then Return
        Dim verbindung = Registry.CurrentUser.CreateSubKey(Key & "\datenbanken\" & database & "\Verbindung")
        For Each value In values
            Dim pair = value.Split({"="c}, 2)
            verbindung.SetValue(pair(0), pair(1))
        Next
    End Sub

    ' Shows Form1 as My.Application does, closing each message box that its Load shows, and
    ' keeps each box's caption and text.
    Private Shared Function LoadForm1(messages As List(Of String)) As Form1
        Dim form As New Form1
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f IsNot form).ToList()
                    Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    messages.Add(box.Text & ": " & CStr(text.GetValue(box)))
                    box.Close()
                Next
            End Sub
        closer.Start()
        form.Show()
        closer.Dispose()
        form.Close()
        Return form
    End Function

    <Fact>
    Public Sub ChecksTheConnectionAndKeepsTheDatabaseKey()
        WriteSettings(StandIns.Database, standIns.Connection(StandIns.Password))
        Dim messages As New List(Of String)
        Dim form = LoadForm1(messages)
        Assert.Empty(messages)
        Assert.Equal(Key & "\datenbanken\Kanzlei", form.sDatabaseKey)
    End Sub

    <Theory>
    <InlineData(Nothing, Nothing, "WindowsApplication1.Tests: Es ist keine frühere Verbindung angegeben.")>
    <InlineData("Kanzlei", Nothing, "WindowsApplication1.Tests: Keine Verbindungsparameter gefunden.")>
    <InlineData("Kanzlei", "falsch", "Verbindung zu Kanzlei: Login failed for user 'sa'.")>
    Public Sub TellsEachFailureAndKeepsNoDatabaseKey(database As String, password As String, message As String)
        WriteSettings(database, If(password Is Nothing, Nothing, standIns.Connection(password)))
        Dim messages As New List(Of String)
        Dim form = LoadForm1(messages)
        ' Mono's SqlException.Message repeats the server's message under its own first line.
        Assert.StartsWith(message, Assert.Single(messages))
        Assert.Null(form.sDatabaseKey)
    End Sub
End Class
