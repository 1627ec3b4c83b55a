' Provides a modal dialog for picking a server name. Loading the form runs the same refresh as the
' refresh button and menu item. That refresh starts a background worker, which fills serverlist by
' network enumeration off the UI thread, and the completion handler then rebuilds the list view
' from that field. Selecting or double-clicking an item copies its name into the text box, and OK
' stores that text in SelectedServer and closes the dialog with DialogResult.OK.
Imports SelnoTra.NorvivexNetUtils
Public Class frmChooseServer
    Private mSelectedServerValue As String
    Private serverlist As ArrayList
    Public Property SelectedServer() As String
        Get
            Return mSelectedServerValue
        End Get
        Set(ByVal value As String)
            mSelectedServerValue = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only empty text is rejected, so a typed name that does not appear in the list is
        ' accepted as it is; on rejection the dialog stays open.
        If ServerNameMTB.Text = "" Then
            MsgBox("Please Specify a server!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Me.SelectedServer = ServerNameMTB.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ServerNamesLV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNamesLV.SelectedIndexChanged
        If ServerNamesLV.SelectedItems.Count > 0 Then
            ServerNameMTB.Text = ServerNamesLV.SelectedItems(0).Text
        End If
    End Sub

    Private Sub BtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRefresh.Click, RefreshTSMI.Click
        ' RunWorkerAsync throws if the worker is still busy, for example after a second click
        ' during a refresh; printing the message lets the refresh already running finish.
        Try
            bwRefresh.RunWorkerAsync()
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' This runs on the worker thread, so it only assigns the field and leaves all control updates
    ''' to the completion handler.
    ''' </summary>
    Private Sub RefreshServerLists()
        Dim ns As New clsNorvivexNetUtils
        serverlist = ns.EnumNetServer
    End Sub

    Private Sub frmChooseServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BtnRefresh_Click(Me, Nothing)
    End Sub

    Private Sub LargeIconToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LargeIconToolStripMenuItem.Click
        ServerNamesLV.View = View.LargeIcon
    End Sub

    Private Sub SmallIconToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmallIconToolStripMenuItem.Click
        ServerNamesLV.View = View.SmallIcon
    End Sub

    Private Sub DetailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ServerNamesLV.View = View.Details
    End Sub

    Private Sub ListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListToolStripMenuItem.Click
        ServerNamesLV.View = View.List
    End Sub

    Private Sub TileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileToolStripMenuItem.Click
        ServerNamesLV.View = View.Tile
    End Sub

    Private Sub ServerNamesLV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerNamesLV.DoubleClick
        ' This reuses the OK path; the name has already been copied into the text box by
        ' SelectedIndexChanged.
        If Not ServerNamesLV.SelectedItems Is Nothing AndAlso ServerNamesLV.SelectedItems.Count > 0 Then
            OK_Button_Click(Me, Nothing)
        End If
    End Sub

    Private Sub bwRefresh_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwRefresh.DoWork
        Try
            ' On an exception, serverlist keeps its previous value, which may be Nothing, and the
            ' completion handler shows the list accordingly.
            RefreshServerLists()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub bwRefresh_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwRefresh.RunWorkerCompleted
        ' The picture box is hidden whenever a refresh completes, including when no list was
        ' produced.
        PictureBox1.Visible = False
        ' When no enumeration has ever succeeded, the existing items are left in place.
        If Not serverlist Is Nothing Then
            ServerNamesLV.Clear()
            Dim myItem As ListViewItem
            Dim curServer As HostServer
            Dim curImage As Integer = 0
            For cc As Integer = 0 To serverlist.Count - 1
                curServer = serverlist(cc)
                ' Image index 0 marks hosts that report SQL Server and index 1 marks all others.
                curImage = IIf(curServer.HaveSQLServer, 0, 1)
                myItem = New ListViewItem(curServer.Name, curImage)
                ServerNamesLV.Items.Add(myItem)
            Next
        End If
    End Sub
End Class
