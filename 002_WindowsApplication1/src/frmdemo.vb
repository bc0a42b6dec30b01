' On load, the form reads the name of the last used database from the current user's registry and
' builds a SQL Server connection string from that database's stored values. It then test-opens the
' connection. Next it splits the process command line on commas to get a file reference, an
' address id and a participant id. It shows these values and looks up one row each in akten,
' adressen and aktenbeteiligte to fill the description labels, opening and closing the same
' connection for each query.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Public Class frmdemo
    ''' <summary>
    ''' Registry.GetValue needs the full path including the root hive, while
    ''' Registry.CurrentUser.OpenSubKey takes a path relative to it.
    ''' </summary>
    Public Const HCU As String = "HKEY_CURRENT_USER\"
    Public Const ajk As String = "valvavik-Kanzleisoftware"

    ' Key-Namen '
    Friend sGapKey As String = "SOFTWARE\" & ajk
    Friend sZoomKey As String = sGapKey & "\Zoom"
    Friend sOptionenKey As String = sGapKey & "\optionen"
    Friend sFavoritenKey As String = sGapKey & "\favoriten"
    Friend sFavoriten2Key As String = sGapKey & "\favoriten2"
    Friend sAutostartKey As String = sGapKey & "\autostart"
    Friend sDatenbankenKey As String = sGapKey & "\datenbanken"
    ''' <summary>
    ''' Set only after the connection test succeeds.
    ''' </summary>
    Friend sDatabaseKey As String

    Private NetAdoCnnStr As String
    Private Sub frmdemo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sLastUsedDatabase As String
        Dim myKey As RegistryKey
        ' Iniwerte aus der Registry lesen und initialisieren:
        sLastUsedDatabase = CType(Registry.GetValue(HCU & sDatenbankenKey, vbNullChar, String.Empty), String)
        If sLastUsedDatabase Is Nothing Or sLastUsedDatabase = String.Empty Then
            MsgBox("Es ist keine frühere Verbindung angegeben.", _
                   MsgBoxStyle.Critical)
            Exit Sub
        Else
            myKey = Registry.CurrentUser.OpenSubKey(sDatenbankenKey & "\" & _
                                                    sLastUsedDatabase & "\Verbindung")
            If myKey Is Nothing Then
                MsgBox("Keine Verbindungsparameter gefunden.", _
                       MsgBoxStyle.Critical)
                Exit Sub
            End If
        End If
        ' Verbindung zu einer SQL-Server-Datenbank öffnen.
        ' Erzeugen einer ADO.NET-Verbindungsspezifikation
        ' mit den erforderlichen Parametern:
        Dim conStr As New System.Data.SqlClient.SqlConnectionStringBuilder
        Dim keyNames() As String
        keyNames = myKey.GetValueNames()
        Dim value As String
        Dim key As String
        Try
            For Each key In keyNames
                value = myKey.GetValue(key).ToString()
                ' Only these five names are copied into the builder, and any other value under the
                ' key is skipped; an unrecognised keyword would make the builder's Add throw.
                Select Case key
                    Case "Data Source", "Integrated Security", "Initial Catalog", "User Id", "Password"
                        conStr.Add(key, value)
                    Case Else
                        ' auslassen
                End Select
            Next
            NetAdoCnnStr = conStr.ToString()
        Finally
            ' Runs even if reading or adding a value throws, so the key is always released.
            myKey.Close()
        End Try

        Dim verbindung As SqlConnection
        verbindung = New SqlConnection(NetAdoCnnStr)
        Try
            ' Serves as a connection test; on failure the load stops and the labels keep their
            ' designer text.
            verbindung.Open()
        Catch sqlExc As SqlException
            MsgBox(sqlExc.Message, MsgBoxStyle.Exclamation, "Verbindung zu " & sLastUsedDatabase)
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Verbindung zu " & sLastUsedDatabase)
            Exit Sub
        End Try
        verbindung.Close()
        sDatabaseKey = sDatenbankenKey & "\" & sLastUsedDatabase
        Dim arguments As Array
        ' The four appended commas make sure indexes 1 to 3 exist even with fewer arguments. For
        ' example, "prog.exe ,4711/24,15,3" gives "prog.exe ", "4711/24", "15", "3", and missing
        ' fields become empty strings.
        arguments = (System.Environment.CommandLine & ",,,,").Split(New [Char]() {","c})

        Dim Az As String
        Dim Adress As Long
        Dim Abi As Long
        Az = arguments(1).trim
        ' Val reads leading digits and gives 0 for empty or non-numeric text, so a missing id
        ' looks up id 0.
        Adress = Val(arguments(2))
        Abi = Val(arguments(3))
        lblAz.Text = Az
        lblAdressId.Text = Adress.ToString
        lblAbi.Text = Abi.ToString
        Dim dataAdapter As SqlDataAdapter
        dataAdapter = New SqlDataAdapter("SELECT * FROM akten WHERE aktenzeichen=@aktenzeichen", verbindung)
        dataAdapter.SelectCommand.Parameters.AddWithValue("@aktenzeichen", Az)

        Dim Akte As New DataTable
        Try
            verbindung.Open()
            dataAdapter.Fill(Akte)
            ' Only the first matching row is used; with no match the label stays unchanged.
            If Akte.Rows.Count > 0 Then
                lblAktenbezeichnung.Text = Akte.Rows(0)("Kurzrubrum").ToString()
            End If
            verbindung.Close()

            dataAdapter = New SqlDataAdapter("SELECT * FROM adressen WHERE id=@id", verbindung)
            dataAdapter.SelectCommand.Parameters.AddWithValue("@id", Adress)
            Dim Addresse As New DataTable
            verbindung.Open()
            dataAdapter.Fill(Addresse)
            If Addresse.Rows.Count > 0 Then
                lblVollername.Text = Addresse.Rows(0)("Vollername").ToString()
            End If
            verbindung.Close()
            dataAdapter = New SqlDataAdapter("SELECT * FROM aktenbeteiligte WHERE id=@id", verbindung)
            dataAdapter.SelectCommand.Parameters.AddWithValue("@id", Abi)
            Dim Aktenbeteiligter As New DataTable
            verbindung.Open()
            dataAdapter.Fill(Aktenbeteiligter)
            If Aktenbeteiligter.Rows.Count > 0 Then
                lblBetreff.Text = Aktenbeteiligter.Rows(0)("betreff").ToString()
            End If
            verbindung.Close()

            dataAdapter.Dispose()
            Aktenbeteiligter.Dispose()
        Finally
            ' Disposes the connection even when a query throws.
            verbindung.Dispose()
        End Try
    End Sub
    
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Ends the whole application, not just this form.
        Application.Exit()
    End Sub
End Class
