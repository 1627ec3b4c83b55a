' Main window that lists personnel from the NorvivexVas database on a chosen SQL Server and opens
' import or export wizards against that server. RefreshPersonnel fills two parallel combo boxes,
' names in cmbPersonnels and ids in cmbiId, so one index refers to one row in both. The import
' button passes the id at the selected index, the server name and today's Persian date to the
' import wizard. Picking a server updates m_sServer, which every query and wizard uses, then
' reloads the list.
Imports System.Data.SqlClient
Imports System.IO.Directory
Imports System.Diagnostics.Process
Imports System.Text.RegularExpressions.Regex
Imports System.Environment
Imports System.Globalization


Public Class frmMain


#Region "private members"
    Private m_chooseserver As frmChooseServer = New frmChooseServer
    ''' <summary>
    ''' Starts as the local machine name and changes only through btnServer.
    ''' </summary>
    Dim m_sServer As String = My.Computer.Name
#End Region
#Region "private property"
    ''' <summary>
    ''' Recreates the chooser after it has been closed and disposed, so ShowDialog can be called on
    ''' it again.
    ''' </summary>
    Private ReadOnly Property pr_ChooseServer() As frmChooseServer
        Get
            If m_chooseserver Is Nothing OrElse m_chooseserver.IsDisposed Then
                m_chooseserver = New frmChooseServer
            End If
            Return m_chooseserver

        End Get
    End Property

#End Region


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim newImport As NorvivexWabManager.ImportWizard
        Dim pc As System.Globalization.PersianCalendar
        Dim iPersonId As Integer = 1
        If cmbPersonnels.SelectedIndex = -1 Then
            MsgBox("Please select a user!")
            Exit Sub
        End If

        Try
            ' Reads the same index from cmbiId, since RefreshPersonnel adds each id alongside its
            ' name; a parse failure falls back to person id 1.
            iPersonId = Integer.Parse(CStr(cmbiId.Items(cmbPersonnels.SelectedIndex)))
        Catch ex As Exception
            iPersonId = 1
            cmbPersonnels.Text = "1"
        End Try

        ' Stays locked until RefreshPersonnel enables it again.
        cmbPersonnels.Enabled = False
        newImport = New NorvivexWabManager.ImportWizard(Application.StartupPath, m_sServer, iPersonId)
        pc = New System.Globalization.PersianCalendar
        ' Packs the Persian date as yyyymmdd: year 1402, month 7, day 15 gives (140200 + 7) * 100
        ' + 15 = 14020715.
        newImport.PersianDate = ((pc.GetYear(Now) * 100) + pc.GetMonth(Now)) * 100 + pc.GetDayOfMonth(Now)
        newImport.Show(Me)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim newExport As NorvivexWabManager.ExportWizard
        newExport = New NorvivexWabManager.ExportWizard(Application.StartupPath, m_sServer)
        newExport.Show(Me)
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshPersonnel()

    End Sub

    Private Sub btnServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServer.Click
        Dim objServer As SelnoTra.NorvivexNetUtils.clsNorvivexNetUtils

        If pr_ChooseServer.ShowDialog = DialogResult.OK Then
            ' On cancel the previous server stays in use.
            m_sServer = pr_ChooseServer.ServerNameMTB.Text
        End If

        Try

            ' Reading the remote process list serves as a reachability check; if it throws, the
            ' utility class is asked to connect to that server.
            GetProcesses(m_sServer)
        Catch ex As Exception
            objServer = New SelnoTra.NorvivexNetUtils.clsNorvivexNetUtils
            objServer.ConnectToServer(Me.Handle, m_sServer)

        End Try
        RefreshPersonnel()

    End Sub
    Public Sub RefreshPersonnel()
        cmbPersonnels.Items.Clear()
        cmbiId.Items.Clear()
        Dim con As SqlConnection
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader
        Dim name As String
        ' Uses Windows authentication; if opening fails, both lists stay empty and the combo is
        ' not re-enabled.
        con = New SqlConnection("Data Source=" + m_sServer + ";Initial Catalog=NorvivexVas;Connect Timeout=60;User Instance=False;Integrated Security=True")
        Try
            con.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        cmd = New SqlCommand("Select * from tblIMS_CompanyPerson Where bC = 0 And iCId = 2", con)
        Try
            dr = cmd.ExecuteReader
        Catch ex As Exception
            MsgBox(ex.Message)
            con.Close()
            Exit Sub
        End Try
        name = ""
        If dr.HasRows Then
            Do While dr.Read
                ' Display name is chpfName plus a space plus chName, or chName alone when chpfName
                ' is null.
                name = IIf(IsDBNull(dr.Item("chpfName")), "", dr.Item("chpfName") + " ")
                name += dr("chName")
                cmbPersonnels.Items.Add(name)
                ' Added in the same order as the name so both lists keep matching indexes.
                cmbiId.Items.Add(dr("iId").ToString)
            Loop
        End If
        dr.Close()
        con.Close()
        Me.Text = "Impoer & Export (" + m_sServer + ")"
        cmbPersonnels.Enabled = True
    End Sub

    Private Sub btnrefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrefresh.Click
        RefreshPersonnel()
    End Sub
End Class
