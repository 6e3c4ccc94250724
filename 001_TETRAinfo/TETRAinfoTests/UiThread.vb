Imports System.Threading

''' <summary>
''' Runs test code on one long-lived UI thread, as the program runs its forms on one thread; the
''' default form instances (frmMiniT, frmBack, frmConfig) belong to that thread.
''' </summary>
Public Module UiThread
    Private Host As Form

    Public Sub Run(Action As Action)
        If Host Is Nothing Then
            Dim Ready As New ManualResetEvent(False)
            Dim T As New Thread(Sub()
                                    Host = New Form
                                    Dim H = Host.Handle
                                    Ready.Set()
                                    Application.Run()
                                End Sub)
            T.IsBackground = True
            T.SetApartmentState(ApartmentState.STA)
            T.Start()
            Ready.WaitOne()
        End If
        Dim Err As Exception = Nothing
        Host.Invoke(Sub()
                        Try
                            Action()
                        Catch ex As Exception
                            Err = ex
                        End Try
                    End Sub)
        If Err IsNot Nothing Then Throw New Exception(Err.Message, Err)
    End Sub

    ''' <summary>
    ''' Pumps the UI thread's messages until Condition holds or the time is up.
    ''' </summary>
    Public Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Double = 10) As Boolean
        Dim Till As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Till
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return Condition()
    End Function

    ''' <summary>
    ''' The running banner: the program's own default instance, shown once.
    ''' </summary>
    Public Function Banner() As TETRAinfo.frmMiniT
        Dim F As TETRAinfo.frmMiniT = TETRAinfo.My.MyProject.Forms.frmMiniT
        If StartText Is Nothing Then
            F.Show()
            StartText = F.lbl1.Text
            StartColor = F.pbColor.BackColor
        End If
        Return F
    End Function

    ''' <summary>What the banner showed right after its start.</summary>
    Public StartText As String
    Public StartColor As Color
End Module
