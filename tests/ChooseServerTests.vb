Imports SelnoTra

''' <summary>
''' The STA apartment is needed because these tests build and drive WinForms forms on the test
''' thread.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChooseServerTests

    <Test>
    Public Sub TypedNameAndOkGiveTheServer()
        Using dlg As New frmChooseServer
            ' The form is shown first because PerformClick raises Click only on a button that can
            ' be selected, which needs it visible.
            dlg.Show()
            dlg.ServerNameMTB.Text = "DbHost7"
            dlg.OK_Button.PerformClick()
            Assert.AreEqual("DbHost7", dlg.SelectedServer)
            Assert.AreEqual(DialogResult.OK, dlg.DialogResult)
        End Using
    End Sub

    <Test>
    Public Sub SelectingAnItemCopiesItsName()
        Using dlg As New frmChooseServer
            dlg.Show()
            dlg.ServerNamesLV.Items.Add("DbHost9").Selected = True
            Assert.AreEqual("DbHost9", dlg.ServerNameMTB.Text)
        End Using
    End Sub

    <Test>
    Public Sub FailedSearchKeepsTheList()
        Using dlg As New frmChooseServer
            dlg.Show()
            dlg.ServerNamesLV.Items.Add("DbHost3")
            dlg.BtnRefresh.PerformClick()
            ' No network search is to be had here, so each one fails.
            Do While dlg.bwRefresh.IsBusy OrElse dlg.PictureBox1.Visible
                ' DoEvents pumps this thread's messages so the worker's completion, posted back to
                ' the UI thread, can run and hide PictureBox1; only then is the list checked.
                Application.DoEvents()
            Loop
            Assert.AreEqual(1, dlg.ServerNamesLV.Items.Count)
        End Using
    End Sub
End Class
