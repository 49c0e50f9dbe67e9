''' <summary>
''' Answers the modal boxes that an action opens, from a timer that ticks inside their loop.
''' </summary>
Friend Module Modal

    ''' <summary>
    ''' Runs action; each modal box it opens gets the next reply: a DialogResult presses that
    ''' button, a String is typed into the box's text field and accepted. Boxes past the replies
    ''' get OK. Returns the text each box showed: a message, or the text its field offered.
    ''' </summary>
    Function Answer(ByVal action As Action, ByVal ParamArray replies() As Object) As List(Of String)
        Dim texts As New List(Of String)
        Dim answered As New List(Of System.Windows.Forms.Form)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As System.Windows.Forms.Form In Application.OpenForms
                    If box.Modal AndAlso box.Visible AndAlso Not answered.Contains(box) Then
                        answered.Add(box)
                        ' Mono's message box draws its text itself and keeps it in this field.
                        Dim message = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Dim edit = FindEdit(box)
                        texts.Add(If(message IsNot Nothing, message.GetValue(box), edit.Text))
                        Dim reply As Object = If(texts.Count <= replies.Length, replies(texts.Count - 1), DialogResult.OK)
                        If TypeOf reply Is String Then
                            edit.Text = reply
                            box.AcceptButton.PerformClick()
                        Else
                            box.DialogResult = reply
                        End If
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>
    ''' The box's text field: the InputBox's text box, or the file dialog's file name box.
    ''' </summary>
    Private Function FindEdit(ByVal parent As Control) As Control
        For Each child As Control In parent.Controls
            If TypeOf child Is TextBox OrElse (TypeOf child Is ComboBox AndAlso CType(child, ComboBox).DropDownStyle = ComboBoxStyle.DropDown) Then Return child
            Dim inner = FindEdit(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

End Module
