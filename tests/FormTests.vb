''' <summary>
''' The jobs that need no database: start, settings and the survivor threshold.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub StartOpensTheWindowWithWelcomeAndZeroTicks()
        Dim form As frmMain = OpenForm()
        Assert.Equal("Clan SoD Score System Manager (Made by Fennotia)", form.Text)
        Assert.Equal("Welcome... Made by Fennotia... Licensed to melleLia", form.lblStatus.Text)
        Assert.Equal("0", form.lblTMR.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub SetButtonsCountOnceAndTimerTakesSeconds()
        Dim form As frmMain = OpenForm()
        ' btnSQL is clicked twice, yet after these five clicks and btnTMR the activate button
        ' stays off until btnTBL, so the repeated click did not count as a sixth setting.
        For Each button As Button In {form.btnSQL, form.btnSQL, form.btnDB, form.btnUSR, form.btnPW}
            button.PerformClick()
        Next
        Assert.Equal("Set PW", form.lblStatus.Text)

        form.txtTMR.Text = "abc"
        Assert.Equal({"Must be a numeric"}, Answering(AddressOf form.btnTMR.PerformClick))
        ' A numeric value under one second is still refused as not higher than 0.
        form.txtTMR.Text = "0.4"
        Assert.Equal({"Must be higher than 0"}, Answering(AddressOf form.btnTMR.PerformClick))
        form.txtTMR.Text = "3"
        Assert.Empty(Answering(AddressOf form.btnTMR.PerformClick))
        ' The entered seconds are stored on the timer in milliseconds: 3 becomes 3000.
        Assert.Equal(3000, form.Timer.Interval)
        Assert.Equal("Set TMR", form.lblStatus.Text)
        Assert.False(form.btnFennotiaA.Enabled)

        form.btnTBL.PerformClick()
        Assert.True(form.btnFennotiaA.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub ThresholdKeepsItsLastNumericValue()
        Dim form As frmMain = OpenForm()
        form.txtPNum.Text = "3"
        ' A non-numeric entry does not stick; the box goes back to the last numeric value.
        form.txtPNum.Text = "x"
        Assert.Equal("3", form.txtPNum.Text)
        form.Close()
    End Sub

End Class
