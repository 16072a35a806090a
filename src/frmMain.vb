' Polls a score table on a timer and raises a clan's Cpoint in a second database when enough
' members of one clan share a result row. The six Set buttons each copy one setting (server,
' database, user, password, interval, table) into a field and count it once. After all six are
' set, the start button opens three connections: two to the chosen database and one to ClanDB.
' Each tick scans the score table on the first connection, re-queries matching rows on the third,
' and does every clan lookup and update on the second. Stop closes all three and clears the count,
' so all six settings must be set again.
Imports System.Data.SqlClient

Partial Public Class frmMain

    Private strSQL As String
	Private strDB As String
	Private strUSR As String
	Private strPW As String
	''' <summary>
	''' Interval in milliseconds kept as text, e.g. entering 5 stores "5000".
	''' </summary>
	Private strTMR As String
    Private strTBL As String

	''' <summary>
	''' Last numeric text of txtPNum, default "2". The tick uses it both as the SuccessUser
	''' threshold and as the minimum clan member count for saving.
	''' </summary>
	Private strTXTPNUMOLD As String = "2"
	Private strErrorLog As String = ""
	Private strErrorLog2 As String = ""

	''' <summary>
	''' aReady slots 1 to 6 mark which setting has been set at least once (slot 0 is unused). iReady
	''' counts distinct settings, so clicking one button twice still counts once. bReady turns true
	''' at six.
	''' </summary>
	Private bReady As Boolean = False
	Private iReady As Integer = 0
	Private aReady(6) As Integer

	''' <summary>
	''' strQuery is shared by every query method and is overwritten on each call, so it never holds
	''' a value between calls.
	''' </summary>
	Private connectionString, strQuery As String
    ''' <summary>
    ''' Late-bound objects. Three connections are needed because a SqlConnection without multiple
    ''' active result sets allows only one open reader. objConn holds the outer scan, objConn3 the
    ''' inner scan, and objConn2 the clan lookups made while both are open.
    ''' </summary>
    Private objConn, objReader, objCommand, objConn2, objReader2, objCommand2, objConn3, objReader3, objCommand3

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

	Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		lblStatus.Text = "Welcome... Made by Fennotia... Licensed to melleLia"
        lblTMR.Text = "0"
        Dim i As Integer
        ' Clears slots 1 to 6; slot 0 is never read.
        For i = 1 To 6
            aReady(i) = 0
        Next
	End Sub

	Private Sub btnSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQL.Click
		strSQL = txtSQL.Text

		' Only the first click for a slot raises iReady; later clicks just replace the value. For
		' example, after SQL, DB and USR are set, iReady is 3 and start stays disabled, and a
		' second SQL click leaves it at 3.
		If aReady(1) = 0 Then
			iReady += 1
			If iReady >= 6 Then
				bReady = True
				btnFennotiaA.Enabled = True
			Else
				btnFennotiaA.Enabled = False
			End If
			aReady(1) = 1
		End If

		lblStatus.Text = "Set SQL"
	End Sub

	Private Sub btnDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDB.Click
		strDB = txtDB.Text

		' Same slot rule as the server setting, using slot 2.
		If aReady(2) = 0 Then
			iReady += 1
			If iReady >= 6 Then
				bReady = True
				btnFennotiaA.Enabled = True
			Else
				btnFennotiaA.Enabled = False
			End If
			aReady(2) = 1
		End If

		lblStatus.Text = "Set DB"
	End Sub

	Private Sub btnUSR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUSR.Click
		strUSR = txtUSR.Text

		If aReady(3) = 0 Then
			iReady += 1
			If iReady >= 6 Then
				bReady = True
				btnFennotiaA.Enabled = True
			Else
				btnFennotiaA.Enabled = False
			End If
			aReady(3) = 1
		End If

		lblStatus.Text = "Set USR"
	End Sub

	Private Sub btnPW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPW.Click
		strPW = txtPW.Text

		If aReady(4) = 0 Then
			iReady += 1
			If iReady >= 6 Then
				bReady = True
				btnFennotiaA.Enabled = True
			Else
				btnFennotiaA.Enabled = False
			End If
			aReady(4) = 1
		End If

		lblStatus.Text = "Set PW"
	End Sub

	Private Sub btnTMR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTMR.Click
		Dim strTXTTMR As String = txtTMR.Text

        ' A rejected value exits before slot 5 is touched, so it does not count as set.
        If IsNumeric(strTXTTMR) Then
            ' Whole seconds are used, so 0.4 counts as 0.
            If CInt(strTXTTMR) > 0 Then
                ' CInt rounds, so "1.6" becomes 2 and gives 2000 ms.
                strTMR = CInt(strTXTTMR) * 1000
                Timer.Interval = strTMR
            Else
                MsgBox("Must be higher than 0")
                Exit Sub
            End If
        Else
            MsgBox("Must be a numeric")
            Exit Sub
        End If

        If aReady(5) = 0 Then
            iReady += 1
            If iReady >= 6 Then
                bReady = True
                btnFennotiaA.Enabled = True
            Else
                btnFennotiaA.Enabled = False
            End If
            aReady(5) = 1
        End If

		lblStatus.Text = "Set TMR"
	End Sub

    Private Sub btnTBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTBL.Click
        strTBL = txtTBL.Text

        If aReady(6) = 0 Then
            iReady += 1
            If iReady >= 6 Then
                bReady = True
                btnFennotiaA.Enabled = True
            Else
                btnFennotiaA.Enabled = False
            End If
            aReady(6) = 1
        End If

        lblStatus.Text = "Set TBL"
    End Sub

	Private Sub btnFennotiaA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFennotiaA.Click
        ' The handler does nothing until all six settings are counted, even if the button is
        ' enabled after Stop.
        If iReady >= 6 And bReady Then
            connectionString = (New SqlConnectionStringBuilder With {.DataSource = strSQL, .UserID = strUSR, .Password = strPW, .InitialCatalog = strDB}).ConnectionString

            objConn = New SqlConnection(connectionString)
            ' A second connection to the same database lets the inner reader run while the outer
            ' reader stays open on objConn.
            objConn3 = New SqlConnection(connectionString)

            'clan database
            connectionString = (New SqlConnectionStringBuilder With {.DataSource = strSQL, .UserID = strUSR, .Password = strPW, .InitialCatalog = "ClanDB"}).ConnectionString
            objConn2 = New SqlConnection(connectionString)

            ' Nothing is started or locked until all three are open; a failure closes those
            ' already open and says why.
            Try
                objConn.Open()
                objConn2.Open()
                objConn3.Open()
            Catch ex As Exception
                objConn.Close()
                objConn2.Close()
                objConn3.Close()
                MsgBox(ex.Message)
                Exit Sub
            End Try

            ' The timer starts only after all opens succeed. The Set buttons are disabled so the
            ' settings cannot change while it runs.
            Timer.Enabled = True
            btnFennotiaA.Enabled = False

            btnSQL.Enabled = False
            btnDB.Enabled = False
            btnUSR.Enabled = False
            btnPW.Enabled = False
            btnTMR.Enabled = False
            btnTBL.Enabled = False
            btnStop.Enabled = True

            lstErrorLog.Items.Clear()
            lstErrorLog2.Items.Clear()

            lblStatus.Text = "Activated"
        End If
	End Sub

    Private Sub Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer.Elapsed
        If bReady Then
            ' Counts ticks since start; Stop resets it to 0.
            lblTMR.Text = CInt(lblTMR.Text) + 1

            Dim strCharName, strClanName, strCheckCharName As String
            Dim iServerTime, iTotalPoint, iSuccessUser, iClanPoint, iPPoint, iPNum As Integer

            strQuery = "SELECT CharName, ServerTime, TotalPoint, SuccessUser FROM " & strTBL

            objCommand = New SqlCommand(strQuery, objConn)
            objReader = objCommand.ExecuteReader()

            Try
                While objReader.Read()
                    'this is the return value from -1.total,0.char,1.time,2.point,3.success
                    strCharName = objReader.Item(0)

                    iServerTime = objReader.Item(1)
                    iTotalPoint = objReader.Item(2)
                    iSuccessUser = objReader.Item(3)

                    ' A row is a candidate if TotalPoint is positive or SuccessUser meets the
                    ' threshold. With threshold 2, a row with TotalPoint 0 and SuccessUser 3
                    ' qualifies.
                    If iTotalPoint > 0 Or iSuccessUser >= CInt(strTXTPNUMOLD) Then

                        strClanName = GetClan(strCharName)

                        ' A character with no entry in UL gets "" from GetClan and is skipped.
                        If strClanName <> "" Then
                            iPNum = 1
                            iClanPoint = GetClanPoint(strClanName)

                            ' Finds every row sharing this row's ServerTime, TotalPoint and
                            ' SuccessUser, treated as one shared result. It includes the current
                            ' row, which the loop skips by name.
                            strQuery = "SELECT CharName, Point FROM " & strTBL & " WHERE ServerTime='" & iServerTime & "' AND TotalPoint='" & iTotalPoint & "' AND SuccessUser='" & iSuccessUser & "'"

                            objCommand3 = New SqlCommand(strQuery, objConn3)

                            objReader3 = objCommand3.ExecuteReader()
                            Try
                                While objReader3.Read()
                                    strCheckCharName = objReader3.Item(0)
                                    iPPoint = objReader3.Item(1)
                                    'Check if user is still in the server
                                    If iPPoint > 0 Then
                                        'Check if its the user who is on the killer list
                                        If strCheckCharName <> strCharName Then
                                            'Verify if its from the same clan
                                            If GetClan(strCheckCharName) = strClanName Then
                                                iPNum += 1
                                            Else
                                                iTotalPoint -= iPPoint
                                            End If
                                        End If
                                    End If
                                End While
                            Finally
                                ' The inner reader must close before the next outer row so
                                ' objConn3 can run its next command.
                                objReader3.Close()
                            End Try

                            'Got to be more strict on saving atm
                            If iPNum >= CInt(strTXTPNUMOLD) And iTotalPoint > iClanPoint Then
                                lstErrorLog.Items.Add("SaveData: " & strClanName & "(tPNum:" & iPNum & " & tTPoint:" & iTotalPoint & ")")
                                Call ClanInsertClanScore(strClanName, iTotalPoint)
                            Else
                                lstErrorLog2.Items.Add("NoSaveData: " & strClanName & "(tPNum:" & iPNum & " & tTPoint:" & iTotalPoint & ")")
                            End If
                        End If
                    End If
                End While
            Finally
                objReader.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Overwrites Cpoint with the given total rather than adding to it. ExecuteReader runs the
    ''' UPDATE, and the reader is closed at once to free objConn2.
    ''' </summary>
    Private Sub ClanInsertClanScore(ByRef strClanName As String, ByRef iTotalPoint As Integer)
        strQuery = "UPDATE CL SET Cpoint='" & iTotalPoint & "' WHERE ClanName=@ClanName"
        objCommand2 = New SqlCommand(strQuery, objConn2)
        objCommand2.Parameters.AddWithValue("@ClanName", strClanName)
        objReader2 = objCommand2.ExecuteReader()
        objReader2.Close()
    End Sub

    ''' <summary>
    ''' Returns the clan of the first matching UL row, or "" when the character has none.
    ''' </summary>
    Private Function GetClan(ByRef strCharName As String) As String
        strQuery = "SELECT ClanName FROM UL WHERE ChName=@ChName"
        objCommand2 = New SqlCommand(strQuery, objConn2)
        objCommand2.Parameters.AddWithValue("@ChName", strCharName)
        objReader2 = objCommand2.ExecuteReader()
        Try
            If objReader2.Read() Then
                GetClan = objReader2.GetString(0)
            Else
                GetClan = ""
            End If
        Finally
            objReader2.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for a clan with no CL row, so any positive total exceeds it.
    ''' </summary>
    Private Function GetClanPoint(ByRef strClanName As String) As Integer
        strQuery = "SELECT Cpoint FROM CL WHERE ClanName=@ClanName"
        objCommand2 = New SqlCommand(strQuery, objConn2)
        objCommand2.Parameters.AddWithValue("@ClanName", strClanName)
        objReader2 = objCommand2.ExecuteReader()
        Try
            If objReader2.Read() Then
                GetClanPoint = objReader2.GetInt32(0)
            Else
                GetClanPoint = 0
            End If
        Finally
            objReader2.Close()
        End Try
    End Function

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' This holds only between a successful start and Stop: before start iReady is below 6, and
        ' after Stop it is 0.
        If iReady = 6 And btnFennotiaA.Enabled = False And bReady Then
            objConn.Close()
            objConn2.Close()
            objConn3.Close()
        End If
    End Sub

    ''' <summary>
    ''' The stored settings keep their values, but slots and counts are cleared. Each Set button
    ''' must therefore be clicked again before the start button's handler acts.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        btnStop.Enabled = False
        btnFennotiaA.Enabled = True
        Timer.Enabled = False
        objConn.Close()
        objConn2.Close()
        objConn3.Close()

        lblStatus.Text = "Stopped service..."
        lblTMR.Text = "0"

        Dim i As Integer
        For i = 1 To 6
            aReady(i) = 0
        Next

        btnSQL.Enabled = True
        btnDB.Enabled = True
        btnUSR.Enabled = True
        btnPW.Enabled = True
        btnTMR.Enabled = True
        btnTBL.Enabled = True

        'Is new information
        bReady = False
        iReady = 0
    End Sub

    Private Sub txtPNum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPNum.TextChanged
        If IsNumeric(txtPNum.Text) = False Then
            ' Putting the old text back raises TextChanged again, which then sees a numeric value
            ' and stores it unchanged.
            txtPNum.Text = strTXTPNUMOLD
        Else
            strTXTPNUMOLD = txtPNum.Text
        End If
    End Sub

    Private Sub btnGold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGold.Click
        ' Works only while the timer runs, since the helpers use objConn2. The target clan has the
        ' highest Cpoint, and the entered amount is added to its current money. For example, 500
        ' plus 250 stores 750, and a negative entry lowers it.
        If Timer.Enabled Then
            Dim iSoDClanMoney As Long
            Dim iSoDClanMoneyNew As Long

            Dim strSoDClanName As String = GetSoDClan()
            Dim strSoDClanMoney As String = GetSoDClanMoney(strSoDClanName)
            ' When the clan has no row, GetSoDClanMoney returns Nothing, which fails IsNumeric, so
            ' the money is taken as 0.
            If IsNumeric(strSoDClanMoney) Then
                iSoDClanMoney = CInt(strSoDClanMoney)
            Else
                iSoDClanMoney = 0
            End If

            Dim strSoDClanMoneyAdd As String
            ' Asks again until the answer is numeric.
            Do
                strSoDClanMoneyAdd = InputBox("Currently the SoD Owning Clan (" & strSoDClanName & ") has " & iSoDClanMoney & " Clan Money." & vbCrLf & "How much Clan Money do you want to ADD?", "SoD Clan Money", "0")
                ' Cancel gives an empty answer and adds nothing.
                If strSoDClanMoneyAdd = "" Then Exit Sub
            Loop Until IsNumeric(strSoDClanMoneyAdd)
            iSoDClanMoneyNew = CInt(strSoDClanMoneyAdd)
            iSoDClanMoneyNew = iSoDClanMoney + iSoDClanMoneyNew

            Call SetSoDClanMoney(strSoDClanName, iSoDClanMoneyNew)

            MsgBox("New Clan Money for " & strSoDClanName & " is " & iSoDClanMoneyNew, vbOKOnly Or vbInformation, "New Clan Money")
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the timer is stopped. It sets ClanMoney to the new total rather than
    ''' adding to it.
    ''' </summary>
    Private Sub SetSoDClanMoney(ByRef strClanName As String, ByRef iClanMoney As Integer)
        If Timer.Enabled Then
            strQuery = "UPDATE CL SET ClanMoney='" & iClanMoney & "' WHERE ClanName=@ClanName"
            objCommand2 = New SqlCommand(strQuery, objConn2)
            objCommand2.Parameters.AddWithValue("@ClanName", If(strClanName, ""))
            objReader2 = objCommand2.ExecuteReader()
            objReader2.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the timer is stopped or the clan has no row.
    ''' </summary>
    Private Function GetSoDClanMoney(ByRef strClanName As String) As String
        If Timer.Enabled Then
            strQuery = "SELECT ClanMoney FROM CL WHERE ClanName=@ClanName"
            objCommand2 = New SqlCommand(strQuery, objConn2)
            objCommand2.Parameters.AddWithValue("@ClanName", If(strClanName, ""))
            objReader2 = objCommand2.ExecuteReader()
            Try
                If objReader2.Read() Then
                    GetSoDClanMoney = objReader2.Item(0)
                End If
            Finally
                objReader2.Close()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Takes the first row ordered by Cpoint descending, which is the clan with the top score.
    ''' Clans tied for the top score come back in whatever order the server returns.
    ''' </summary>
    Private Function GetSoDClan() As String
        If Timer.Enabled Then
            strQuery = "SELECT ClanName FROM CL ORDER BY Cpoint DESC"
            objCommand2 = New SqlCommand(strQuery, objConn2)
            objReader2 = objCommand2.ExecuteReader()
            Try
                If objReader2.Read() Then
                    GetSoDClan = objReader2.Item(0)
                End If
            Finally
                objReader2.Close()
            End Try
        End If
    End Function
End Class
