' 代替部品 (stand-in): 入手できない市販コントロール WakoCombBoxEx.WakoComboBoxEx の代わり。
' フォーカスがある間は OnBackColor、ない間は OutBackColor を背景色にする ComboBox。
Namespace WakoCombBoxEx
    Public Class WakoComboBoxEx
        Inherits System.Windows.Forms.ComboBox

        Public Property OnBackColor As System.Drawing.Color = System.Drawing.SystemColors.Window
        Public Property OutBackColor As System.Drawing.Color = System.Drawing.SystemColors.Window

        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            Me.BackColor = OnBackColor
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
            Me.BackColor = OutBackColor
            MyBase.OnLeave(e)
        End Sub
    End Class
End Namespace
