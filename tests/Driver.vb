' Windows Forms under Mono wants one UI thread, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real frmMain as a user would, and the SQL Server stand-in that it talks to.
''' </summary>
Public Module Driver

    Public Port As Integer

    Public Function OpenForm() As frmMain
        Dim form As New frmMain
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Runs the action and answers the dialogs it opens: each InputBox takes the next answer, each
    ''' message box is closed. Returns the texts of the message boxes.
    ''' </summary>
    Public Function Answering(ByVal action As Action, ByVal ParamArray answers As String()) As List(Of String)
        Dim messages As New List(Of String)
        Dim pending As New Queue(Of String)(answers)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) Not TypeOf f Is frmMain)
                If dialog Is Nothing Then Return
                Dim field As TextBox = dialog.Controls.OfType(Of TextBox)().FirstOrDefault()
                If field IsNot Nothing Then
                    field.Text = pending.Dequeue()
                    dialog.DialogResult = DialogResult.OK
                Else
                    messages.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                    dialog.Close()
                End If
            End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return messages
    End Function

    Public Sub PumpUntil(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(15)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public Sub SetAll(ByVal form As frmMain)
        For Each button As Button In {form.btnSQL, form.btnDB, form.btnUSR, form.btnPW, form.btnTMR, form.btnTBL}
            button.PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' Starts the stand-in on a free loopback port and a new data folder, and fills both databases
    ''' through it from the schema files and the given rows.
    ''' </summary>
    Public Sub StartStandIn(ByVal records As String, ByVal clans As String)
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim server As New Threading.Thread(Sub() SqlServerStandIn.Main({folder, Port.ToString()}))
        server.IsBackground = True
        server.Start()
        PumpUntil(Function() Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(e) e.Port = Port))
        Query("SOD2DB", File.ReadAllText("SOD2DB.sql") & records)
        Query("ClanDB", File.ReadAllText("ClanDB.sql") & clans)
    End Sub

    ''' <summary>
    ''' Runs the SQL through the stand-in and gives the first column of its rows, joined by commas.
    ''' </summary>
    Public Function Query(ByVal database As String, ByVal sql As String) As String
        Using connection As New SqlConnection("server=127.0.0.1," & Port & ";user id=sa;password=pw;database=" & database)
            connection.Open()
            Using reader As SqlDataReader = New SqlCommand(sql, connection).ExecuteReader()
                Dim values As New List(Of String)
                While reader.Read()
                    values.Add(reader(0).ToString())
                End While
                Return String.Join(",", values)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Opens the window and activates it against the stand-in with the timer set to the given seconds.
    ''' </summary>
    Public Function Activated(ByVal seconds As String) As frmMain
        Dim form As frmMain = OpenForm()
        form.txtSQL.Text = "127.0.0.1," & Port
        form.txtTMR.Text = seconds
        SetAll(form)
        form.btnFennotiaA.PerformClick()
        Return form
    End Function

End Module
