' Closes every box that the code under test shows (as Cancel or the close button would) and keeps
' the title and texts of each. A MsgBox or InputBox runs a modal loop, in which the timer ticks.
' Mono's message box draws its text itself and keeps it in the field msgbox_text.
Friend Class BoxCloser
  Implements IDisposable

  Public ReadOnly Shown As New List(Of String)
  Private WithEvents mTimer As New Timer With {.Interval = 300}

  Public Sub New()
    mTimer.Start()
  End Sub

  Private Sub CloseBoxes(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
      Dim message As Reflection.FieldInfo = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
      Shown.Add(box.Text & "|" & If(message Is Nothing, "", CStr(message.GetValue(box))) & "|" & String.Join("|", AllTexts(box)))
      box.Close()
    Next
  End Sub

  Private Shared Function AllTexts(ByVal parent As Control) As IEnumerable(Of String)
    Return parent.Controls.Cast(Of Control).SelectMany(Function(c) AllTexts(c).Concat({c.Text}))
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    mTimer.Dispose()
  End Sub
End Class
