Imports System.Linq
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' What the program screens need in a test: CentralMain's part served in the test process (a
''' LansaTix.Remoting.Communicator, which the local pieces call and which loads their central
''' pieces from the test's assemblies), and a UI thread
''' on which a user's answers are given: every message box is answered OK, every candidate list
''' takes its first row.
''' </summary>
Friend Module CentralHost
    Private ReadOnly Gate As New Object
    Private Server As LansaTix.Remoting.Communicator

    ''' <summary>
    ''' Starts the server once per test run, before the first screen opens, on a free port of this
    ''' machine, and registers its URL as the Communicator's client entry, which the screens' message
    ''' library (Ae_MsgL0.AE_StartUp) then uses instead of registering its own.
    ''' </summary>
    Friend Sub Start()
        SyncLock Gate
            If Server IsNot Nothing Then Return
            ' As CentralMain and the programs run (README: LANG=ja_JP.UTF-8): the slips' dates are
            ' written in the culture of the threads the server and the screens create from now on.
            Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("ja-JP")
            Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            free.Start()
            Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
            free.Stop()
            ChannelServices.RegisterChannel(New HttpChannel(port), False)
            Server = New LansaTix.Remoting.Communicator()
            Server.SetActiveMax(9999)
            RemotingServices.Marshal(Server, "REMOTING")
            RemotingConfiguration.RegisterWellKnownClientType(GetType(LansaTix.Remoting.Communicator), "http://localhost:" & port & "/REMOTING")
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs body on a new STA thread, which the screens it opens belong to, and rethrows what it
    ''' threw.
    ''' </summary>
    Friend Sub RunOnUi(body As Action)
        Start()
        Dim failure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Dim ui As New Thread(
            Sub()
                Using answering As New Windows.Forms.Timer With {.Interval = 100}
                    AddHandler answering.Tick, AddressOf Answer
                    answering.Start()
                    Try
                        body()
                    Catch ex As Exception
                        failure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                    End Try
                End Using
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        failure?.Throw()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            ElseIf TypeOf f Is SyveTec.AbstractSListBox2 Then
                KeyDown(f.Controls.OfType(Of ListBox)().First(), Keys.Enter)
            End If
        Next
    End Sub

    Friend Sub Pump(ms As Integer)
        Dim t = Environment.TickCount
        While Environment.TickCount - t < ms
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Friend Sub KeyDown(c As Control, key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>Types text into the form's control named name and presses Enter.</summary>
    Friend Sub KeyIn(f As Form, name As String, text As String)
        Dim c = f.Controls.Find(name, True)(0)
        c.Focus()
        Pump(200)
        c.Text = text
        KeyDown(c, Keys.Enter)
        Pump(1000)
    End Sub

    ''' <summary>The text the form's control named name shows.</summary>
    Friend Function Shown(f As Form, name As String) As String
        Return f.Controls.Find(name, True)(0).Text.Trim()
    End Function

    ''' <summary>Clicks the form's button named name (Cm_Execute is F2 ...).</summary>
    Friend Sub Click(f As Form, name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
        Pump(1000)
    End Sub

    ''' <summary>
    ''' Puts the screen away hidden, with the forms it owns (Mono keeps its message boxes as owned
    ''' forms). It is not closed: a program's end (Ae_MsgL0.AE_Exit) ends its own process, here the
    ''' test host. Nor is it finalized: its Dispose would then end its central session and lay out
    ''' its forms (Mono's Form.Dispose) on the finalizer thread, during a later test.
    ''' </summary>
    Friend Sub PutAway(f As Form)
        For Each owned In f.OwnedForms
            owned.Hide()
            GC.SuppressFinalize(owned)
        Next
        f.Hide()
        GC.SuppressFinalize(f)
    End Sub

    ''' <summary>The programs' database (tests/App.config), opened as the masters' data layer opens it.</summary>
    Friend ReadOnly Db As SyveTec.DataApp = OpenDb()

    Private Function OpenDb() As SyveTec.DataApp
        Dim app As New SyveTec.DataApp()
        app.OpenALcl(Nothing)
        Return app
    End Function

    ''' <summary>Runs a statement on the programs' database (tests/App.config).</summary>
    Friend Sub Sql(text As String)
        Dim c = SyveTec.RDBConnection.GetConnection()
        Try
            c.ExecuteUpdate(text)
        Finally
            c.Close()
        End Try
    End Sub

    ''' <summary>The first column of the first row (SQL gives it as text), Nothing with no row.</summary>
    Friend Function Query(text As String) As String
        Dim c = SyveTec.RDBConnection.GetConnection()
        Try
            Dim rs = c.ExecuteQuery(text)
            Try
                Return If(rs.FetchNext(), rs.GetString(0), Nothing)
            Finally
                rs.Close()
            End Try
        Finally
            c.Close()
        End Try
    End Function
End Module
