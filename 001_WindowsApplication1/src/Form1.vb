' On load, reads the last-used database name from the current user's registry, builds a SQL Server
' connection string from that database's stored "Verbindung" values and test-opens a connection.
' sDatabaseKey is set only after the open succeeds. Every earlier failure shows a message box and
' leaves it Nothing.
Imports System.Data.SqlClient
Imports Microsoft.Win32


Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Const HCU As String = "HKEY_CURRENT_USER\"

    Public Const ajk As String = "valvavik-Kanzleisoftware"

    Friend sGapKey As String = "SOFTWARE\" & ajk

    Friend sZoomKey As String = sGapKey & "\Zoom"

    Friend sOptionenKey As String = sGapKey & "\optionen"

    Friend sFavoritenKey As String = sGapKey & "\favoriten"

    Friend sFavoriten2Key As String = sGapKey & "\favoriten2"

    Friend sAutostartKey As String = sGapKey & "\autostart"

    Friend sDatenbankenKey As String = sGapKey & "\datenbanken"

    Friend sDatabaseKey As String

    Private NetAdoCnnStr As String

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sLastDatabase = CStr(Registry.GetValue(HCU & sDatenbankenKey, vbNullChar, String.Empty))
        ' GetValue returns Nothing when the key is missing, so both checks are needed.
        If sLastDatabase Is Nothing Or sLastDatabase = String.Empty Then
            MsgBox("Es ist keine frühere Verbindung angegeben.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Dim rkKey As RegistryKey = Registry.CurrentUser.OpenSubKey(sDatenbankenKey & "\" & sLastDatabase & "\Verbindung")

        If rkKey Is Nothing Then
            MsgBox("Keine Verbindungsparameter gefunden.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Dim NetAdoCnnStrBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()

        Try
            For Each sValue In rkKey.GetValueNames()
                ' Each registry value, whatever its type, is turned into text before it goes to
                ' the builder.
                Dim sValueData As String = rkKey.GetValue(sValue).ToString()
                Select Case sValue
                    ' Only these five keywords reach the connection string. Any other value under
                    ' the key is skipped.
                    Case "Data Source", "Integrated Security", "Initial Catalog", "User Id", "Password"
                        NetAdoCnnStrBuilder.Add(sValue, sValueData)
                    Case Else
                End Select
            Next

            NetAdoCnnStr = NetAdoCnnStrBuilder.ToString()
        Finally
            ' The key is closed even if the builder throws on a value it rejects.
            rkKey.Close()
        End Try

        Dim NetAdoCnn As New SqlConnection(NetAdoCnnStr)
        Try
            NetAdoCnn.Open()
        Catch ex As SqlException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Verbindung zu " & sLastDatabase)
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Verbindung zu " & sLastDatabase)
            Exit Sub
        End Try
        ' The connection only checks reachability and is not kept open.
        NetAdoCnn.Close()

        sDatabaseKey = sDatenbankenKey & "\" & sLastDatabase

    End Sub

End Class
