Imports System.Globalization
Imports System.Net.NetworkInformation
Imports SelnoTra

' Runs against the SQL Server stand-in on a fresh database of stubs/SqlServer/SamplePeople.sql.
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainTests

    <Test>
    Public Sub StartListsThePeopleOfCompany2()
        Using main As New frmMain
            main.Show()
            ' The names and ids come from SamplePeople.sql in this order, and the two lists are
            ' parallel: index 1 of cmbPersonnels goes with "2" in cmbiId, which the import tests
            ' rely on.
            CollectionAssert.AreEqual({"Ali Rezaei", "Karimi", "Maryam Hosseini"}, main.cmbPersonnels.Items)
            CollectionAssert.AreEqual({"1", "2", "5"}, main.cmbiId.Items)
            ' The server in the title defaults to the machine name, and the title must match this
            ' spelling exactly.
            Assert.AreEqual("Impoer & Export (" & Environment.MachineName & ")", main.Text)
        End Using
    End Sub

    <Test>
    Public Sub RefreshGivesItsConnectionBack()
        Using main As New frmMain
            main.Show()
            Dim before As Integer = ServerConnections()
            main.btnrefresh.PerformClick()
            main.btnrefresh.PerformClick()
            ' Two refreshes must not raise the count, so each refresh has to close the connection
            ' it opens; LessOrEqual tolerates other connections closing meanwhile.
            Assert.LessOrEqual(ServerConnections(), before)
        End Using
    End Sub

    Private Function ServerConnections() As Integer
        ' Only client-side sockets are counted: a connection to the local server has remote port
        ' 1433 on the client end, while the server's end has local port 1433 and is not counted.
        Return IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections().Count(Function(c) c.RemoteEndPoint.Port = 1433)
    End Function

    <Test>
    Public Sub ImportOpensTheWizardForTheSelectedPerson()
        Dim pc As New PersianCalendar
        Using main As New frmMain
            main.Show()
            main.cmbPersonnels.SelectedIndex = 1
            main.Button1.PerformClick()
            Dim wizard As NorvivexWabManager.ImportWizard = main.OwnedForms.OfType(Of NorvivexWabManager.ImportWizard).Single()
            StringAssert.Contains("Server: " & Environment.MachineName & vbCrLf & "Person id: 2", wizard.Controls(0).Text)
            ' The wizard gets the Persian date as yyyymmdd, for example 1403, month 2, day 9 gives
            ' 1403*10000 + 2*100 + 9 = 14030209.
            Assert.AreEqual(pc.GetYear(Now) * 10000 + pc.GetMonth(Now) * 100 + pc.GetDayOfMonth(Now), wizard.PersianDate)
            Assert.IsFalse(main.cmbPersonnels.Enabled)

            main.btnrefresh.PerformClick()
            ' Importing disables the person list, and only a refresh enables it again.
            Assert.IsTrue(main.cmbPersonnels.Enabled)
        End Using
    End Sub

    <Test>
    Public Sub ImportWithANonNumericIdFallsBackToPerson1()
        Using main As New frmMain
            main.Show()
            main.cmbiId.Items(2) = "x"
            main.cmbPersonnels.SelectedIndex = 2
            main.Button1.PerformClick()
            Dim wizard As NorvivexWabManager.ImportWizard = main.OwnedForms.OfType(Of NorvivexWabManager.ImportWizard).Single()
            ' The trailing line break keeps a longer id such as 12 from matching "Person id: 1".
            StringAssert.Contains("Person id: 1" & vbCrLf, wizard.Controls(0).Text)
        End Using
    End Sub

    <Test>
    Public Sub ExportOpensTheWizardForTheServer()
        Using main As New frmMain
            main.Show()
            main.Button2.PerformClick()
            Dim wizard As NorvivexWabManager.ExportWizard = main.OwnedForms.OfType(Of NorvivexWabManager.ExportWizard).Single()
            StringAssert.StartsWith("Server: " & Environment.MachineName & vbCrLf, wizard.Controls(0).Text)
        End Using
    End Sub

    <Test>
    Public Sub ChangeServerReloadsFromTheChosenServer()
        Using main As New frmMain
            main.Show()
            ' Emptying the list first shows that the three names that follow come from the reload
            ' after the server change.
            main.cmbPersonnels.Items.Clear()
            ChangeServer(main, ".", ok:=True)
            Assert.AreEqual("Impoer & Export (.)", main.Text)
            Assert.AreEqual(3, main.cmbPersonnels.Items.Count)

            ChangeServer(main, Environment.MachineName, ok:=False)
            ' Cancelling the dialog leaves the server, and so the title, unchanged.
            Assert.AreEqual("Impoer & Export (.)", main.Text)
        End Using
    End Sub

    ''' <summary>Clicks "Chanse Server" and answers the modal dialog with the name, then OK or Cancel.</summary>
    Private Sub ChangeServer(ByVal main As frmMain, ByVal server As String, ByVal ok As Boolean)
        ' The timer must be started before the click because the dialog is modal: PerformClick
        ' does not return until it closes, and the Tick handler runs inside the dialog's message
        ' loop.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       Dim dlg As frmChooseServer = Application.OpenForms.OfType(Of frmChooseServer).FirstOrDefault(Function(f) f.Visible)
                                       ' Ticks before the dialog is visible do nothing, so the
                                       ' answer waits for the next tick 200 ms later.
                                       If dlg Is Nothing Then Return
                                       timer.Stop()
                                       dlg.ServerNameMTB.Text = server
                                       If ok Then dlg.OK_Button.PerformClick() Else dlg.Cancel_Button.PerformClick()
                                   End Sub
            timer.Start()
            main.btnServer.PerformClick()
        End Using
    End Sub
End Class
