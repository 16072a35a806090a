''' <summary>
''' The jobs that talk to SQL Server, here the stand-in: Activate, the score tick, Stop, clan money
''' and Close.
''' </summary>
Public Class DatabaseTests

    ' Round 100: Alice and Bob of Red survive beside Eve of Blue. Round 200: Carl of Green alone.
    ' Round 300: Nobody has no clan.
    Private Const Records As String =
        "INSERT INTO SOD2RecByFennotia VALUES ('Alice',100,500,3,300),('Bob',100,500,3,200),('Eve',100,500,3,100),('Carl',200,50,1,50),('Nobody',300,70,0,70);"
    Private Const Clans As String =
        "INSERT INTO UL VALUES ('Alice','Red'),('Bob','Red'),('Eve','Blue'),('Carl','Green');" &
        "INSERT INTO CL VALUES ('Red',100,1000),('Blue',50,10),('Green',0,0);"

    Public Sub New()
        StartStandIn(Records, Clans)
    End Sub

    <Fact>
    Public Sub ActivateAndTickSaveTheWinningClanTotal()
        ' Nothing listens on port 1: the failed Activate says why and leaves the
        ' timer off and the settings open.
        Dim form As frmMain = OpenForm()
        form.txtSQL.Text = "127.0.0.1,1"
        form.txtTMR.Text = "1"
        SetAll(form)
        Assert.Single(Answering(AddressOf form.btnFennotiaA.PerformClick))
        Assert.False(form.Timer.Enabled)
        Assert.True(form.btnSQL.Enabled)

        ' Bob's missing Point fails the first tick; the next tick, with it back, works again.
        Query("SOD2DB", "UPDATE SOD2RecByFennotia SET Point=NULL WHERE CharName='Bob'")
        form.txtSQL.Text = "127.0.0.1," & Port
        form.btnSQL.PerformClick()
        form.btnFennotiaA.PerformClick()
        Assert.Equal("Activated", form.lblStatus.Text)
        Assert.False(form.btnSQL.Enabled)
        Assert.True(form.btnStop.Enabled)

        PumpUntil(Function() form.lblTMR.Text = "1")
        Query("SOD2DB", "UPDATE SOD2RecByFennotia SET Point=200 WHERE CharName='Bob'")
        PumpUntil(Function() form.lblTMR.Text = "2")
        Assert.Equal("2", form.lblTMR.Text)
        ' Alice's record: two of Red survived and Eve's 100 points are taken off 500.
        Assert.Equal({"SaveData: Red(tPNum:2 & tTPoint:400)"}, form.lstErrorLog.Items.Cast(Of String)())
        ' Bob's total no longer beats Red's new 400; Blue and Green have too few survivors.
        Assert.Equal({"NoSaveData: Red(tPNum:2 & tTPoint:400)", "NoSaveData: Blue(tPNum:1 & tTPoint:0)", "NoSaveData: Green(tPNum:1 & tTPoint:50)"},
                     form.lstErrorLog2.Items.Cast(Of String)())
        Assert.Equal("400,50,0", Query("ClanDB", "SELECT Cpoint FROM CL"))
        form.Close()
    End Sub

    <Fact>
    Public Sub StopEndsTheServiceUntilAllSixAreSetAgain()
        Dim form As frmMain = Activated("100")
        form.btnStop.PerformClick()
        Assert.False(form.Timer.Enabled)
        Assert.Equal("Stopped service...", form.lblStatus.Text)
        Assert.Equal("0", form.lblTMR.Text)
        Assert.True(form.btnTBL.Enabled)

        form.btnFennotiaA.PerformClick()
        Assert.False(form.Timer.Enabled)
        Assert.Empty(Answering(AddressOf form.btnGold.PerformClick, "5"))

        SetAll(form)
        form.btnFennotiaA.PerformClick()
        Assert.Equal("Activated", form.lblStatus.Text)
        Assert.True(form.Timer.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub ClanMoneyAddsTheEnteredAmountToTheLeadingClan()
        Dim form As frmMain = Activated("100")
        Assert.Equal({"New Clan Money for Red is 1250"}, Answering(AddressOf form.btnGold.PerformClick, "many", "250"))
        Assert.Equal("1250", Query("ClanDB", "SELECT ClanMoney FROM CL WHERE ClanName='Red'"))
        form.Close()
    End Sub

    <Fact>
    Public Sub CloseWhileActivatedClosesTheConnections()
        Dim form As frmMain = Activated("100")
        form.Close()
        For Each name As String In {"objConn", "objConn2", "objConn3"}
            Dim connection As SqlConnection = GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
            Assert.Equal(ConnectionState.Closed, connection.State)
        Next
    End Sub

End Class
