''' <summary>
''' Starts the program through its generated MyApplication.Run while a 200 ms UI timer picks the
''' most recently opened form, checks that it is visible and closes it; closing that form ends Run,
''' and the test then checks that the form shown at start was a Form1.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensForm1AndEndsWhenItIsClosed()
        Dim shown As Form = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               shown = Application.OpenForms(Application.OpenForms.Count - 1)
                               Assert.True(shown.Visible)
                               shown.Close()
                           End Sub
        t.Start()
        ' Run returns only once the main form has been closed.
        Call New gdalinfo.My.MyApplication().Run({})
        Assert.IsType(Of gdalinfo.Form1)(shown)
    End Sub

End Class
