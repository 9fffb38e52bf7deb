Imports System.Text

''' <summary>
''' 入力をShift_JISのバイト数で制限するテキストボックス。mintMaxByte が 0 のときは制限しない。
''' </summary>
Public Class NnsTextBox
    Inherits TextBox

    ''' <summary>
    ''' Shared by every instance, so both handlers count bytes the same way: a full-width character
    ''' such as あ counts 2 against mintMaxByte and an ASCII letter counts 1.
    ''' </summary>
    Private Shared ReadOnly mencSJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    '入力可能バイト数
    Public mintMaxByte As Integer

    ''' <summary>打鍵で上限を超える文字は受け付けない。</summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If mintMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
            ' Builds the text as it would be once the key replaces the current selection, e.g.
            ' "ABC" with "B" selected and key あ gives "AあC", 4 bytes, which a limit of 3 rejects.
            Dim strNew As String = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar)
            If mencSJIS.GetByteCount(strNew) > mintMaxByte Then e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>入力中に貼り付け等で上限を超えたときは、上限に収まるところで切る。</summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Only user edits are trimmed. Text set while unfocused is left as is. Setting Text below
        ' re-enters this handler within the limit, so the base handler runs only for the trimmed
        ' text.
        If mintMaxByte > 0 AndAlso Focused AndAlso mencSJIS.GetByteCount(Text) > mintMaxByte Then
            Dim strText As String = Text
            ' Drops one character at a time from the end, e.g. limit 5, "ABあい" (6 bytes) becomes
            ' "ABあ" (4 bytes).
            Do While mencSJIS.GetByteCount(strText) > mintMaxByte
                strText = strText.Substring(0, strText.Length - 1)
            Loop
            Text = strText
            SelectionStart = strText.Length
            Return
        End If
        MyBase.OnTextChanged(e)
    End Sub

End Class
