Imports System.Windows.Forms
Imports TorteFen

''' <summary>The host's calls Iface.Open and Iface.Close.</summary>
Public Class IfaceTests

    ''' <summary>Runs the action inside the modal dialog that Iface.Open shows, which is closed afterwards in any case; returns Open's result.</summary>
    Private Shared Function OpenAndDo(action As Action(Of dlgGear)) As Integer
        ' Open does not return until the dialog closes; the tick comes 300 ms later inside the
        ' dialog's message loop and stops itself, so the action runs exactly once.
        Dim t As New Timer With {.Interval = 300}
        Dim err As Exception = Nothing
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Try
                                   action(Application.OpenForms.OfType(Of dlgGear)().Single())
                               Catch ex As Exception
                                   err = ex
                               Finally
                                   ' Close in Finally ends the modal dialog even when the action
                                   ' fails, so Open returns instead of blocking the test.
                                   Iface.Close("")
                               End Try
                           End Sub
        t.Start()
        Dim result As Integer = Iface.Open("")
        ' The failure from inside the dialog is raised again only after Open has returned.
        If err IsNot Nothing Then Throw New Exception("in the dialog", err)
        Return result
    End Function

    <Fact>
    Public Sub Open_ModalInTheHostsLanguage_SecondOpenDoesNothing_CloseSavesTheLayout()
        NewRecord()
        Environment.SetEnvironmentVariable("PEPS_COUNTRY", "044")
        Dim layout As String = clsGlobal.UserSettingsFile()
        If File.Exists(layout) Then File.Delete(layout)
        Dim second As Integer = -1, culture As String = "", modal As Boolean
        Assert.Equal(1, OpenAndDo(Sub(d)
                                      modal = d.Modal
                                      ' A second Open while the dialog is open returns 1 without
                                      ' showing another dialog.
                                      second = Iface.Open("")
                                      culture = Threading.Thread.CurrentThread.CurrentUICulture.Name
                                      Iface.Close("")
                                  End Sub))
        Assert.True(modal)
        Assert.Equal(1, second)
        ' Country 044 from PEPS_COUNTRY makes the UI culture en-GB.
        Assert.Equal("en-GB", culture)
        ' Closing the dialog wrote the layout file again after it was deleted at the start.
        Assert.True(File.Exists(layout))
        Assert.Empty(Application.OpenForms.OfType(Of dlgGear)())
    End Sub

    <Fact>
    Public Sub LayoutDelete_RemovesTheLayoutFileAfterClosing()
        NewRecord()
        Dim layout As String = clsGlobal.UserSettingsFile()
        File.WriteAllText(layout, "<Layout />")
        ' LayoutDelete removes the file only after the dialog has closed.
        Assert.Equal(1, OpenAndDo(Sub(d) Click(GearCtl(d).ts_g, "LayoutDelete")))
        Assert.False(File.Exists(layout))
    End Sub

End Class
