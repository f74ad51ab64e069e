'==============================================================================
' Test support: runs every test body on one UI thread (the program's default
' form instances, timers and globals live on it) and answers the program's
' modal dialogs as a person would, so a job can run end to end.
'==============================================================================
Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

Module UI
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private uiThread As Thread
    Private WithEvents answerTimer As System.Windows.Forms.Timer
    Private ReadOnly formHandlers As New List(Of KeyValuePair(Of Type, Action(Of Form)))

    ''' <summary>Answers for the next message boxes (a DialogResult) and file dialogs (a path), in order. With none queued a message box gets OK.</summary>
    Public ReadOnly Answers As New Queue(Of Object)
    ''' <summary>Texts of the message boxes shown during the test, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>The program's default form instances (My.Forms of TelsaZo).</summary>
    Public ReadOnly Property Forms As TelsaZo.My.MyProject.MyForms
        Get
            Return TelsaZo.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>The folder of TelsaZo.exe, where it reads and writes its INI and TV table.</summary>
    Public ReadOnly Property ProgramDir As String
        Get
            Return Path.GetDirectoryName(GetType(TelsaZo.Form_Top).Assembly.Location)
        End Get
    End Property

    ''' <summary>Runs body on the UI thread and rethrows what it throws.</summary>
    Public Sub Run(ByVal body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(AddressOf Loop_) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim err As ExceptionDispatchInfo = Nothing
        Using done As New ManualResetEvent(False)
            work.Add(Sub()
                         Try
                             Answers.Clear()
                             Messages.Clear()
                             formHandlers.Clear()
                             body()
                             DisposeForms()
                         Catch ex As Exception
                             err = ExceptionDispatchInfo.Capture(ex)
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            done.WaitOne()
        End Using
        If err IsNot Nothing Then err.Throw()
    End Sub

    ''' <summary>
    ''' Disposes the default form instances a test left: Mono's finalizer of a closed form with text
    ''' boxes throws at unload, and the test run then ends in error.
    ''' </summary>
    Private Sub DisposeForms()
        For Each p In GetType(TelsaZo.My.MyProject.MyForms).GetProperties().Where(Function(x) GetType(Form).IsAssignableFrom(x.PropertyType))
            p.SetValue(Forms, Nothing)
        Next
    End Sub

    Private Sub Loop_()
        answerTimer = New System.Windows.Forms.Timer With {.Interval = 100}
        answerTimer.Start()
        For Each a In work.GetConsumingEnumerable()
            a()
        Next
    End Sub

    ''' <summary>When a modal form of type T shows, handle runs once with it; the form is then closed unless handle closed or hid it.</summary>
    Public Sub OnForm(Of T As Form)(ByVal handle As Action(Of T))
        formHandlers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) handle(DirectCast(f, T))))
    End Sub

    ''' <summary>Loads the INI and TV table beside the exe, then the start path of Load_Main_Job up to the main window, as at a start with LocationDispFlag 0.</summary>
    Public Sub StartAt(ByVal location As Integer)
        tMyInfo = Nothing   ' as in a new process: no unit listed by an earlier test
        RestoreIni()
        SetIni("Location", location.ToString())
        SetIni("LocationDispFlag", "0")
        DetachEnd(Forms.Form_Top)
        OnForm(Of Form_Top)(Sub(f) f.Hide())
        Load_Main_Job()
        Forms.Form_Top = Nothing
    End Sub

    ''' <summary>Form_Top ends the process when it closes (End in its FormClosing); a test detaches that so the test run goes on.</summary>
    Public Sub DetachEnd(ByVal f As Form)
        Dim m = f.GetType().GetMethod(f.GetType().Name & "_FormClosing", BindingFlags.Instance Or BindingFlags.NonPublic)
        If m IsNot Nothing Then RemoveHandler f.FormClosing, DirectCast([Delegate].CreateDelegate(GetType(FormClosingEventHandler), f, m), FormClosingEventHandler)
    End Sub

    ''' <summary>Shows the main window (after StartAt) as a person sees it, with its End on closing detached.</summary>
    Public Function ShowTop() As Form_Top
        DetachEnd(Forms.Form_Top)
        Forms.Form_Top.Show()
        Return Forms.Form_Top
    End Function

    ''' <summary>Puts the shipped INI back beside the exe (a copy is kept at the first call of a run).</summary>
    Public Sub RestoreIni()
        Dim ini = Path.Combine(ProgramDir, STR_INI_FILE_NAME)
        If File.Exists(ini & ".orig") Then File.Copy(ini & ".orig", ini, True) Else File.Copy(ini, ini & ".orig")
    End Sub

    ''' <summary>The lines of the INI beside the exe.</summary>
    Public Function IniLines() As String()
        Return File.ReadAllLines(Path.Combine(ProgramDir, STR_INI_FILE_NAME))
    End Function

    ''' <summary>Sets one key of the INI beside the exe.</summary>
    Public Sub SetIni(ByVal key As String, ByVal value As String)
        Dim ini = Path.Combine(ProgramDir, STR_INI_FILE_NAME)
        Dim lines = File.ReadAllLines(ini).Select(Function(l) If(l.StartsWith(key & "="), key & "=" & value, l)).ToArray()
        File.WriteAllText(ini, String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    ''' <summary>Add on the main window, typing ip and pressing OK.</summary>
    Public Sub AddUnit(ByVal ip As String)
        OnForm(Of Form_AddNewDevice)(Sub(f)
                                         f.MTxt_IP.Text = ip
                                         f.Btn_OK.PerformClick()
                                     End Sub)
        Btn_Add_Top_Job()
    End Sub

    ''' <summary>Cells of the editor's group column cg: the band (DG_Band) and the shown frequency rows (DG_CG).</summary>
    Public Function GroupOf(ByVal f As Form_CustomSetting, ByVal cg As Integer) As Object()
        Return {f.DG_Band.Rows(0).Cells(cg).Value}.Concat(f.DG_CG.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) r.Cells(cg).Value)).ToArray()
    End Function

    ''' <summary>
    ''' A WL .src whose group C01 holds the first four frequencies of band 0, made by the editor's
    ''' MakeSrcData and WriteSrcFile from Create new file; gives the group as the editor showed it.
    ''' </summary>
    Public Function MakeSrc(path As String) As Object()
        Dim group As Object() = Nothing
        OnForm(Of Form_ModelSetting)(Sub(m) m.Btn_OK.PerformClick())
        OnForm(Of Form_CustomSetting)(Sub(f)
                                          Dim src() As Byte = Nothing
                                          For r = 0 To 3
                                              f.DG_CG.Rows(r).Cells(0).Value = r
                                          Next
                                          MakeSrcData(src, DEST_INDEX_0, f.Cmb_CH_Num, f.Txt_Custom_Name, f.Cmb_Custom_Type, f.DG_TV_CH, f.DG_Band, f.DG_CG)
                                          WriteSrcFile(src, path)
                                          group = GroupOf(f, 0)
                                          Answers.Enqueue(DialogResult.No)     ' closing asks to save the change
                                      End Sub)
        Btn_New_Top_Job()
        Messages.Clear()
        Return group
    End Function

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
        If top Is Nothing Then Return
        If top.GetType().Name = "MessageBoxForm" Then
            Messages.Add(CStr(Field(top, "msgbox_text")))
            top.DialogResult = If(Answers.Count > 0 AndAlso TypeOf Answers.Peek() Is DialogResult, DirectCast(Answers.Dequeue(), DialogResult), DialogResult.OK)
        ElseIf TypeOf Field(top, "owner") Is FileDialog Then
            Dim dlg = Field(top, "owner")
            If Answers.Count > 0 AndAlso TypeOf Answers.Peek() Is String Then
                DirectCast(Field(dlg, "fileNameComboBox"), ComboBox).Text = CStr(Answers.Dequeue())
                GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dlg, New Object() {Nothing, EventArgs.Empty})
            Else
                top.DialogResult = DialogResult.Cancel
            End If
        Else
            Dim i = formHandlers.FindIndex(Function(k) k.Key.IsInstanceOfType(top))
            If i < 0 Then Return
            Dim handle = formHandlers(i).Value
            formHandlers.RemoveAt(i)
            ' Run once this tick is over: a timer doesn't tick again inside its own Tick, and the
            ' dialogs the handler opens (e.g. Add's OK job) need it to be answered.
            top.BeginInvoke(Sub()
                                handle(top)
                                If top.Visible AndAlso Not top.IsDisposed Then top.Close()
                            End Sub)
        End If
    End Sub

    Private Function Field(ByVal o As Object, ByVal name As String) As Object
        Dim t = o.GetType()
        While t IsNot Nothing
            Dim f = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        End While
        Return Nothing
    End Function
End Module
