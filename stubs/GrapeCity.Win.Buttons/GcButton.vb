' GrapeCity.Win.Buttons.GcButton と GrapeCity.Win.Common.FlatStyleEx（GrapeCity 社の市販ボタンコントロール）の代わり。
' 画面のデザイナーが設定するメンバーのうち Button に無いものだけを持つ: DisabledForeColor（無効の間の文字色）と
' FlatStyle As FlatStyleEx。

Namespace GrapeCity.Win.Common
    Public Enum FlatStyleEx
        Flat = System.Windows.Forms.FlatStyle.Flat
    End Enum
End Namespace

Namespace GrapeCity.Win.Buttons
    Public Class GcButton
        Inherits Button

        Public Property DisabledForeColor As Color = SystemColors.GrayText

        Public Shadows Property FlatStyle As GrapeCity.Win.Common.FlatStyleEx
            Get
                Return CType(MyBase.FlatStyle, GrapeCity.Win.Common.FlatStyleEx)
            End Get
            Set(value As GrapeCity.Win.Common.FlatStyleEx)
                MyBase.FlatStyle = CType(value, System.Windows.Forms.FlatStyle)
            End Set
        End Property

        ' 無効の間は Button が文字を灰色で描くので、背景・画像・文字を自分で描く。
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Enabled Then
                MyBase.OnPaint(e)
                Return
            End If
            e.Graphics.Clear(BackColor)
            If Image IsNot Nothing Then
                Dim a As Integer = Position(ImageAlign)
                e.Graphics.DrawImage(Image, (Width - Image.Width) * (a Mod 4) \ 2, (Height - Image.Height) * (a \ 4) \ 2)
            End If
            Dim t As Integer = Position(TextAlign)
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, DisabledForeColor, CType((t Mod 4) + (t \ 4) * 4, TextFormatFlags))
        End Sub

        ' ContentAlignment の桁: 列 (Mod 4) は 0 左 1 中 2 右、行 (\ 4) は 0 上 1 中 2 下。
        Private Shared Function Position(align As ContentAlignment) As Integer
            Return CInt(Math.Log(CInt(align), 2))
        End Function
    End Class
End Namespace
