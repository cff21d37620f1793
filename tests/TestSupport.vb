Imports System.IO
Imports System.Threading
Imports Mono.Data.Sqlite
Imports _peldeRen.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on one UI thread with a message loop, answers the program's message boxes
''' and input boxes, and makes data folders from the shipped schema.
''' </summary>
Public Module Ui
    Private pump As Form
    ''' <summary>Texts of the message boxes shown since the last Reset.</summary>
    Public Messages As New List(Of String)
    ''' <summary>Answers for the next message boxes (Yes, No, OK...); OK/Yes when empty.</summary>
    Public Answers As New Queue(Of DialogResult)
    ''' <summary>Texts typed into the next input boxes, or the file names chosen in file dialogs.</summary>
    Public Inputs As New Queue(Of String)

    Public Sub Run(body As Action)
        If pump Is Nothing OrElse pump.IsDisposed OrElse Not pump.IsHandleCreated Then StartPump()
        Dim err As Exception = Nothing
        Dim done = pump.BeginInvoke(CType(Sub()
                                              Try
                                                  body()
                                              Catch ex As Exception
                                                  err = ex
                                              End Try
                                          End Sub, MethodInvoker))
        If Not done.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(120)) Then
            ' The UI thread is stuck (a dialog nobody answers): leave it and start a new one next time.
            Dim open = String.Join(", ", System.Windows.Forms.Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & " '" & f.Text & "'"))
            pump = Nothing
            Throw New TimeoutException("The program did not return within 120 s; open forms: " & open)
        End If
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Private Sub StartPump()
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                pump = New Form With {.ShowInTaskbar = False, .Opacity = 0}
                                Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
                                AddHandler tm.Tick, AddressOf Answer
                                tm.Start()
                                AddHandler pump.Load, Sub() ready.Set()
                                System.Windows.Forms.Application.Run(pump)
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>Closes a modal message box or input box that the program is waiting on.</summary>
    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal Then Continue For
            Dim box = f.Controls.OfType(Of TextBox).FirstOrDefault()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), If(f.Controls.Cast(Of Control).Any(Function(c) c.Text = "Yes"), DialogResult.Yes, DialogResult.OK))
            ElseIf f.GetType().Name = "DialogForm" AndAlso f.Tag Is Nothing Then
                ' Mono's file dialog, once: the next Inputs entry is typed as the file name, then Save/Open.
                f.Tag = "answered"
                f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = If(Inputs.Count > 0, Inputs.Dequeue(), "")
                Dim ok = f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open")
                f.BeginInvoke(CType(Sub() ok.PerformClick(), MethodInvoker))
            ElseIf box IsNot Nothing Then
                box.Text = If(Inputs.Count > 0, Inputs.Dequeue(), "")
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ''' <summary>The message boxes' texts joined, for assertions.</summary>
    Public Function Said() As String
        Return String.Join(" | ", Messages)
    End Function
End Module

''' <summary>Data folders made from the shipped schema (src/Schema), and the program's start.</summary>
Public Module TestProgram
    Public ReadOnly RepoRoot As String = FindRoot()

    Private Function FindRoot(<System.Runtime.CompilerServices.CallerFilePath> Optional here As String = "") As String
        Return Path.GetDirectoryName(Path.GetDirectoryName(here))
    End Function

    ''' <summary>Runs SQL text against a SQLite file (the company, licence or plan database).</summary>
    Public Sub Exec(file As String, sql As String, ParamArray values() As Object)
        Using c As New SqliteConnection("Data Source=" & file)
            c.Open()
            Using cmd As New SqliteCommand(sql, c)
                For Each v In values
                    cmd.Parameters.Add(New SqliteParameter With {.Value = v})
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Scalar(file As String, sql As String, ParamArray values() As Object) As Object
        Using c As New SqliteConnection("Data Source=" & file)
            c.Open()
            Using cmd As New SqliteCommand(sql, c)
                For Each v In values
                    cmd.Parameters.Add(New SqliteParameter With {.Value = v})
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A new data folder with company Co1.mdb, the licence and plan databases and the templates.
    ''' The licence row is written as the test asks (Test, Pwd), dated today.
    ''' </summary>
    Public Function NewData(Optional register As String = "RegN", Optional modules As String = "Z") As String
        Dim dir = Path.Combine(Path.GetTempPath(), "peldeRen-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(Path.Combine(dir, "dbase", "backup"))
        Directory.CreateDirectory(Path.Combine(dir, "Import"))
        Dim templates = Path.Combine(RepoRoot, "src", "Templates")
        For Each f In Directory.GetFiles(templates, "*", SearchOption.AllDirectories)
            Dim target = Path.Combine(dir, f.Substring(templates.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        Directory.CreateDirectory(Path.Combine(dir, "Custom", "Co1"))
        File.Copy(Path.Combine(dir, "Custom", "Dashboard.xlsx"), Path.Combine(dir, "Custom", "Co1", "Dashboard.xlsx"))
        Exec(Path.Combine(dir, "dbase", "Co1.mdb"), File.ReadAllText(Path.Combine(RepoRoot, "src", "Schema", "company.sql")))
        Exec(Path.Combine(dir, "quabeRix.mdb"), File.ReadAllText(Path.Combine(RepoRoot, "src", "Schema", "licence.sql")))
        Exec(Path.Combine(dir, "Plan.mdb"), File.ReadAllText(Path.Combine(RepoRoot, "src", "Schema", "plan.sql")))
        Exec(Path.Combine(dir, "quabeRix.mdb"), "UPDATE Ass SET Test=?, Pwd=?, SN='0123', Installdate=?", register, modules, Today.ToString("dd/MM/yyyy"))
        Return dir
    End Function

    Public Function Company(dir As String) As String
        Return Path.Combine(dir, "dbase", "Co1.mdb")
    End Function

    ''' <summary>
    ''' Starts the program as a user does: FrmLogin (licence), the user CONTROLLER, FrmCoSelector
    ''' with Co1.mdb, and the main window. Call inside Ui.Run.
    ''' </summary>
    Public Sub Start(dir As String, Optional user As String = "CONTROLLER")
        StopProgram()
        Ui.Messages.Clear()
        MySettings.Default.ProPath = dir
        MyProject.Forms.FrmLogin.Show()
        MyProject.Forms.FrmLogin.TextBox1.Text = user
        MyProject.Forms.FrmLogin.Button1.PerformClick()
        Dim sel = MyProject.Forms.FrmCoSelector
        sel.ListBox1.SelectedItem = "Co1.mdb"
        sel.Button1.PerformClick()
    End Sub

    ''' <summary>Closes every window of the program without ending the test's message loop.</summary>
    Public Sub StopProgram()
        _peldeRen.Main.Changeco = True
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(_peldeRen.Main).Assembly AndAlso f.MdiParent Is Nothing Then f.Close() : f.Dispose()
        Next
        _peldeRen.Main.Changeco = False
    End Sub

    Public Function Window() As _peldeRen.MDIParent1
        Return MyProject.Forms.MDIParent1
    End Function
End Module

''' <summary>A user's actions on a FarPoint grid.</summary>
Public Module Grid
    ''' <summary>A user's edit of a grid cell: the text, then the grid's Change event.</summary>
    Public Sub Edit(ss As FarPoint.Win.Spread.FpSpread, r As Integer, c As Integer, text As String)
        ss.ActiveSheet.Cells(r, c).Text = text
        Raise(ss, "ChangeEvent", "FarPoint.Win.Spread.ChangeEventArgs", r, c)
    End Sub

    ''' <summary>A click on the button cell at row r: the grid's ButtonClicked handlers run on that active row.</summary>
    Public Sub PressButtonCell(ss As FarPoint.Win.Spread.FpSpread, r As Integer)
        ss.ActiveSheet.ActiveRowIndex = r
        Raise(ss, "ButtonClickedEvent", "FarPoint.Win.Spread.EditorNotifyEventArgs", r, 0)
    End Sub

    Private Sub Raise(ss As FarPoint.Win.Spread.FpSpread, ev As String, argType As String, r As Integer, c As Integer)
        Dim f = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim args = Activator.CreateInstance(ss.GetType().Assembly.GetType(argType), f, Nothing, New Object() {r, c}, Nothing)
        CType(GetType(FarPoint.Win.Spread.FpSpread).GetField(ev, f).GetValue(ss), [Delegate]).DynamicInvoke(ss, args)
    End Sub
End Module
