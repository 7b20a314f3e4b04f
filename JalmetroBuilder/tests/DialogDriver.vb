''' <summary>
''' Answers the dialogs that the code under test shows: each call waits, on a timer of the test's
''' thread, for a visible form holding a button with the given text, then clicks it.
''' </summary>
Public Module DialogDriver

    ''' <summary>Whatever the answer's Before action threw, or Nothing.</summary>
    Public LastError As Exception

    Private ReadOnly Pending As New List(Of Object)

    ''' <summary>
    ''' Answers are given in the order they were asked for: each waits until those before it
    ''' have been given.
    ''' </summary>
    Public Sub Answer(ByVal ButtonText As String, Optional ByVal Before As Action(Of Form) = Nothing)
        Dim Token As New Object
        Pending.Add(Token)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                If Not Pending.Contains(Token) Then
                    timer.Dispose()
                    Return
                End If
                If Pending(0) IsNot Token Then Return
                For Each f As Form In System.Windows.Forms.Application.OpenForms
                    Dim button As Button = FindControl(Of Button)(f, Function(b) b.Visible AndAlso b.Text = ButtonText)
                    If f.Visible AndAlso button IsNot Nothing Then
                        Pending.Remove(Token)
                        timer.Dispose()
                        Try
                            If Before IsNot Nothing Then Before(f)
                        Catch ex As Exception
                            LastError = ex
                        End Try
                        button.PerformClick()
                        Return
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Drops the answers not given yet.</summary>
    Public Sub ForgetAnswers()
        Pending.Clear()
    End Sub

    Public Function FindControl(Of T As Control)(ByVal Parent As Control, ByVal Match As Func(Of T, Boolean)) As T
        For Each c As Control In Parent.Controls
            If TypeOf c Is T AndAlso Match(CType(c, T)) Then Return CType(c, T)
            Dim inner As T = FindControl(Of T)(c, Match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks a check box or other control as the mouse would.</summary>
    Public Sub Click(ByVal Target As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Paints the form into a bitmap, which runs its Paint handlers.</summary>
    Public Sub Paint(ByVal Target As Form)
        Using bitmap As New Bitmap(Target.Width, Target.Height)
            Target.DrawToBitmap(bitmap, New Rectangle(0, 0, Target.Width, Target.Height))
        End Using
    End Sub

End Module
