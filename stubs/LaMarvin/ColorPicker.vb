' Stand-in for the LaMarvin ColorPicker control, written from the calls of frmColorDialog:
' a button that shows its colour and lets the user pick another through a ColorDialog.
Namespace DiagramControl.LaMarvin.Windows.Forms

    Public Class ColorPicker
        Inherits Button

        Private m_color As Color = Color.Black

        Public Event ColorChanged As EventHandler

        Public Property Color() As Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Color)
                If value = m_color Then Exit Property
                m_color = value
                BackColor = If(value.A = 0, SystemColors.Control, value)
                Text = If(value.IsNamedColor, value.Name, "#" & (value.ToArgb() And &HFFFFFF).ToString("X6"))
                ForeColor = If(value.GetBrightness() < 0.5, Color.White, Color.Black)
                RaiseEvent ColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using dlg As New ColorDialog
                dlg.Color = m_color
                If dlg.ShowDialog(Me) = DialogResult.OK Then Color = dlg.Color
            End Using
        End Sub

    End Class

End Namespace
