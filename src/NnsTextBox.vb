Namespace NnsTextBox

    ''' <summary>
    ''' 入力長を Shift_JIS のバイト数で制限するテキストボックス (mintMaxByte 0 = 制限なし)。
    ''' 入力・貼付けで制限を超えて長くなる変更は元に戻す。プログラムからの Text 設定は制限しない。
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        Public mintMaxByte As Integer

        Private Shared mencSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private mstrOld As String = ""
        ''' <summary>
        ''' True while the Text setter writes, so text set by the program skips the byte limit.
        ''' </summary>
        Private mblnSet As Boolean
        ''' <summary>
        ''' True while a rejected change is being reverted; the revert raises TextChanged again, and
        ''' that call must do nothing.
        ''' </summary>
        Private mblnBack As Boolean

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                mblnSet = True
                MyBase.Text = value
                mblnSet = False
                mstrOld = MyBase.Text
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            Dim intNew As Integer
            Dim intPos As Integer
            If mblnBack Then Exit Sub
            If mblnSet = False AndAlso mintMaxByte > 0 Then
                intNew = mencSJIS.GetByteCount(MyBase.Text)
                ' Rejects only changes that exceed the limit and also add bytes, so deletions
                ' still work on text that is already over: with a limit of 10 and old text of 12
                ' bytes, a change to 11 bytes is kept.
                If intNew > mintMaxByte AndAlso intNew > mencSJIS.GetByteCount(mstrOld) Then
                    '入力を取り消す
                    intPos = Math.Max(Me.SelectionStart - (MyBase.Text.Length - mstrOld.Length), 0)
                    mblnBack = True
                    MyBase.Text = mstrOld
                    mblnBack = False
                    Me.SelectionStart = Math.Min(intPos, mstrOld.Length)
                    ' Returns without calling MyBase.OnTextChanged, so TextChanged handlers never
                    ' see the rejected text.
                    Exit Sub
                End If
            End If
            If mblnSet = False Then mstrOld = MyBase.Text
            MyBase.OnTextChanged(e)
        End Sub

    End Class

End Namespace
