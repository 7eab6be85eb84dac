Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

Public Class StartTests

    ''' <summary>
    ''' A start with no key stored (the test removes it): frmMain asks for the key, a made-up key is
    ''' called invalid, it asks once more, calls it invalid again and ends, with no login form and no
    ''' connection. A timer on the UI thread answers each dialog as a user would and notes its title.
    ''' </summary>
    <Fact>
    Public Sub StartRefusesMadeUpLicenceKeyAndEnds()
        Dim titles As New List(Of String)
        Dim ui As New Thread(
            Sub()
                Dim answered As New HashSet(Of Form)
                Dim tick As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler tick.Tick,
                    Sub()
                        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                            If frm Is SQLLocator.My.MyProject.Forms.frmMain OrElse frm.InvokeRequired OrElse Not frm.Visible OrElse Not answered.Add(frm) Then Continue For
                            titles.Add(frm.Text)
                            For Each box As TextBox In frm.Controls.OfType(Of TextBox)()
                                box.Text = "MADE-UP-1234-5678"
                            Next
                            CType(frm.AcceptButton, Button).PerformClick()
                        Next
                    End Sub
                tick.Start()
                Application.Run(SQLLocator.My.MyProject.Forms.frmMain)
                tick.Dispose()
            End Sub)

        StartAsNewUser()   ' a fresh start: earlier tests may have left the globals connected
        Registry.CurrentUser.CreateSubKey("Software\SQLLocator").DeleteValue("LicenseKey", False)
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()

        Assert.True(ui.Join(TimeSpan.FromSeconds(60)), "the program did not end")
        Assert.Equal(New String() {"Product License Key", "Invalid License Key", "Enter Product License Key", "Invalid License Key"}, titles.ToArray())
        Assert.False(SQLLocator.modGlobal.gboolConnectedToServer)
        Assert.Equal(ConnectionState.Closed, SQLLocator.modGlobal.gconnMaster.State)
    End Sub

End Class
