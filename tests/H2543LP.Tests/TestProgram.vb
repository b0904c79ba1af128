Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports clsCommDB
Imports Oracle.DataAccess.Client

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as a user does, one start per test, on the one UI thread all tests share, and
''' puts a test's own rows into the database.
''' </summary>
Friend Module TestProgram

    Private ReadOnly mJobs As New BlockingCollection(Of Action)
    Private mUiThread As Thread

    ''' <summary>
    ''' Runs body on the UI thread and waits for it; a failure there fails the test.
    ''' </summary>
    Friend Sub OnUi(ByVal body As Action)
        If mUiThread Is Nothing Then
            mUiThread = New Thread(Sub()
                                       For Each job As Action In mJobs.GetConsumingEnumerable()
                                           job()
                                       Next
                                   End Sub)
            mUiThread.SetApartmentState(ApartmentState.STA)
            mUiThread.IsBackground = True
            mUiThread.Start()
        End If
        Dim failure As ExceptionDispatchInfo = Nothing
        Using done As New ManualResetEventSlim
            mJobs.Add(Sub()
                          Try
                              body()
                          Catch ex As Exception
                              failure = ExceptionDispatchInfo.Capture(ex)
                          End Try
                          done.Set()
                      End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' Starts the program afresh: the module as at a new start, then the main window shown.
    ''' </summary>
    Friend Function StartProgram() As frmH2543LP
        GetType(ModH2543LP_Main).TypeInitializer.Invoke(Nothing, Nothing)
        Dim frm As New frmH2543LP
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' Starts the program on the UI thread, hands its window to body and ends the program after.
    ''' </summary>
    Friend Sub WithProgram(ByVal body As Action(Of frmH2543LP))
        OnUi(Sub()
                 Dim frm As frmH2543LP = StartProgram()
                 Try
                     body(frm)
                 Finally
                     frm.Close()
                 End Try
             End Sub)
    End Sub

    ''' <summary>
    ''' Answers the next window of type T that opens (a modal one included) with answer.
    ''' </summary>
    Friend Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T), Optional ByVal match As Func(Of T, Boolean) = Nothing)
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (match Is Nothing OrElse match(f)))
                                 If frm IsNot Nothing Then
                                     tmr.Dispose()
                                     answer(frm)
                                 End If
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Closes the next message box and hands its texts to seen.
    ''' </summary>
    Friend Sub WhenMessage(ByVal seen As Action(Of String))
        WhenShown(Of Form)(Sub(frm)
                               Dim strTexts As String = String.Join("|", frm.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                   Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(frm))))
                               frm.Close()
                               seen(strTexts)
                           End Sub, Function(frm) frm.GetType().Name = "MessageBoxForm")
    End Sub

    ''' <summary>
    ''' Raises a control's event as Windows does, through its protected On... method.
    ''' </summary>
    Friend Sub Raise(ByVal ctl As Control, ByVal strOnEvent As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(strOnEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(ctl, {e})
    End Sub

    Private mcnnTest As OracleConnection

    ''' <summary>
    ''' Runs SQL on the program's database, the values bound as :P1, :P2, ...
    ''' </summary>
    Friend Sub Sql(ByVal strSQL As String, ByVal ParamArray values() As Object)
        If mcnnTest Is Nothing Then
            Dim objCommDB As New mclsCommDB With {.mstrPATH = AppDomain.CurrentDomain.BaseDirectory}
            objCommDB.pfc共通開始(Nothing)
            objCommDB.pfcDBOpen()
            mcnnTest = objCommDB.mcnnMate
        End If
        Dim cmd As New OracleCommand(strSQL, mcnnTest)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.Add("P" & (i + 1), values(i))
        Next
        cmd.ExecuteReader().Close()
    End Sub

    ''' <summary>
    ''' Inserts rows into table(columns), one array of values a row.
    ''' </summary>
    Friend Sub Rows(ByVal strTable As String, ByVal ParamArray rows()() As Object)
        For Each row() As Object In rows
            Sql("INSERT INTO " & strTable & " VALUES (" & String.Join(",", row.Select(Function(v, i) ":P" & (i + 1))) & ")", row)
        Next
    End Sub

    ''' <summary>
    ''' Empties every table but the system master and the messages.
    ''' </summary>
    Friend Sub ClearRows()
        For Each strTable As String In {"TANTO", "TENPO", "BUMON", "SYOHN", "SNAME", "TANRI", "BAISJ_M2", "SITZM", "IDOTZ", "URTZM", "ZAITZ"}
            Sql("DELETE FROM " & strTable)
        Next
    End Sub

End Module
