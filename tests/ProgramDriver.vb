Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program from its start form on a thread of its own, as its start does, and plays a script
''' on its forms from a timer: each step is tried on every tick until it returns True.
''' </summary>
Public Class ProgramDriver
    Private ReadOnly mSteps As New Queue(Of Func(Of Boolean))
    Private mFailure As Exception

    Public Shared ReadOnly Property StartPath As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    ''' <summary>A step tried until it returns True.</summary>
    Public Sub WaitFor(ByVal stp As Func(Of Boolean))
        mSteps.Enqueue(stp)
    End Sub

    ''' <summary>
    ''' A step done once, from a timer of its own, so that a modal form it opens leaves the script
    ''' running.
    ''' </summary>
    Public Sub Act(ByVal stp As Action)
        mSteps.Enqueue(Function()
                           Dim tmr As New Windows.Forms.Timer With {.Interval = 1}
                           AddHandler tmr.Tick, Sub()
                                                    tmr.Stop()
                                                    Try
                                                        stp()
                                                    Catch ex As Exception
                                                        Fail(ex)
                                                    End Try
                                                End Sub
                           tmr.Start()
                           Return True
                       End Function)
    End Sub

    ''' <summary>Keeps the first failure; the test stops waiting for the program's thread.</summary>
    Private Sub Fail(ByVal ex As Exception)
        If mFailure Is Nothing Then mFailure = ex
    End Sub

    ''' <summary>Waits for the shown form of type T, then acts on it.</summary>
    Public Sub OnForm(Of T As Form)(ByVal stp As Action(Of T))
        WaitFor(Function() Shown(Of T)() IsNot Nothing)
        Act(Sub() stp(Shown(Of T)()))
    End Sub

    ''' <summary>Waits for a message box, checks its text and answers it.</summary>
    Public Sub AnswerMessage(ByVal strText As String, Optional ByVal result As DialogResult = DialogResult.OK)
        WaitFor(Function() MessageForm() IsNot Nothing)
        Act(Sub()
                Dim frm As Form = MessageForm()
                Assert.Equal(strText, CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                frm.DialogResult = result
            End Sub)
    End Sub

    ''' <summary>Waits for the shown form titled strTitle, then acts on it.</summary>
    Public Sub OnTitled(ByVal strTitle As String, ByVal stp As Action(Of Form))
        WaitFor(Function() Titled(strTitle) IsNot Nothing)
        Act(Sub() stp(Titled(strTitle)))
    End Sub

    Public Shared Function Titled(ByVal strTitle As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible And Not f.InvokeRequired And f.Text = strTitle)
    End Function

    ''' <summary>Calls a control's protected event method, such as OnEnter or OnLeave, as focus does.</summary>
    Public Shared Sub Raise(ByVal ctl As Control, ByVal strMethod As String)
        GetType(Control).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>The shown form of type T of this thread; a failed test's program may still stand on another.</summary>
    Public Shared Function Shown(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible And Not f.InvokeRequired)
    End Function

    Public Shared Function MessageForm() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible And Not f.InvokeRequired And f.GetType.Name = "MessageBoxForm")
    End Function

    ''' <summary>Presses a key on a form as its KeyDown sees it.</summary>
    Public Shared Sub Press(ByVal frm As Form, ByVal keyData As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(keyData)})
    End Sub

    ''' <summary>Answers the open file dialog titled strTitle: with a file name it saves, with Nothing it cancels.</summary>
    Public Sub AnswerFileDialog(ByVal strTitle As String, ByVal strFile As String)
        OnTitled(strTitle, Sub(frm)
                Dim ctl As List(Of Control) = AllControls(frm)
                If strFile Is Nothing Then
                    ctl.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()
                Else
                    ctl.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                    ctl.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                End If
            End Sub)
    End Sub

    Public Shared Function AllControls(ByVal ctl As Control) As List(Of Control)
        Dim lst As New List(Of Control)
        For Each c As Control In ctl.Controls
            lst.Add(c)
            lst.AddRange(AllControls(c))
        Next
        Return lst
    End Function

    ''' <summary>Runs a body on a thread with a message loop and plays the script; rethrows what failed.</summary>
    Public Sub RunThread(ByVal body As Action, Optional ByVal intSeconds As Integer = 60)
        Dim th As New Thread(Sub()
                                 Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
                                 Dim dtmEnd As Date = Now.AddSeconds(intSeconds)
                                 AddHandler tmr.Tick, Sub()
                                                          Try
                                                              If Now > dtmEnd Then
                                                                  Throw New TimeoutException("script stopped at a step; open: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType.Name & If(f.Visible, "+", "-"))))
                                                              End If
                                                              If mSteps.Count > 0 AndAlso mSteps.Peek()() Then
                                                                  mSteps.Dequeue()
                                                              End If
                                                          Catch ex As Exception
                                                              tmr.Stop()
                                                              Fail(ex)
                                                          End Try
                                                      End Sub
                                 AddHandler Application.ThreadException, Sub(s, e) Fail(e.Exception)
                                 tmr.Start()
                                 Try
                                     body()
                                 Catch ex As Exception
                                     Fail(ex)
                                 End Try
                                 tmr.Stop()
                             End Sub)
        th.IsBackground = True
        ' Forms left by earlier runs are finalized now, not while this run draws: GDI+ here is not thread-safe.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        th.Start()
        Do While th.IsAlive And mFailure Is Nothing
            th.Join(100)
        Loop
        If mFailure IsNot Nothing Then
            Throw New Exception("program run failed", mFailure)
        End If
        Assert.Empty(mSteps)
    End Sub

    ''' <summary>Starts the program as its start does, with new shared objects, and plays the script.</summary>
    Public Sub RunProgram(Optional ByVal intSeconds As Integer = 60)
        gFrmMs_Get = Nothing : gFrm集計明細 = Nothing : gFrmプリント範囲 = Nothing : gFrm分析表示 = Nothing
        RunThread(Sub()
                      gobjCommDB = New clsCommDB
                      gobjTenpo = New clsMaster : gobjDbnri = New clsMaster : gobjBunri = New clsMaster
                      gobjBumon = New clsMaster : gobjTanto = New clsMaster : gobjSiire = New clsMaster
                      gobjMaker = New clsMaster : gobjKmf = New clsMaster : gobjClass = New clsMaster
                      gobjRegmf = New clsMaster : gobjSNAME = New clsSNAME : gobjSystm = New clsSystm
                      gobjSyohn = New clsSyohn : gobj日付管理 = New cls日付管理
                      gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細
                      gFrmプリント範囲 = New Frmプリント範囲 : gFrm分析表示 = New FrmMT2501_分析表示
                      mcnnMate = New Npgsql.NpgsqlConnection : gdtbMain = New DataTable
                      Application.Run(New mFrmMT2501)
                  End Sub, intSeconds)
    End Sub
End Class
