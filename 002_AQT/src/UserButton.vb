''' <summary>
''' Flat link-style button of the about box and toolbars (setup_flat_button): a Button whose
''' look is set by the designer and by setup_flat_button.
''' </summary>
Friend Class UserButton
    Inherits Button

    Public Sub New()
        MyBase.New()
        FlatStyle = FlatStyle.Flat
        FlatAppearance.BorderSize = 0
        Cursor = Cursors.Hand
    End Sub
End Class
