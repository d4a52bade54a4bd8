' Supplies the combo-box editor for filter cells, along with a fallback image for the any-value
' entry. The constructor hooks QueryImage on the template control. When no image has been supplied
' yet, the handler shows AnyImage if the selected key is an AnyValue key. Because
' CreateControlMode is Shared and CreateControl returns the template control itself, edits run in
' that one control, so handlers attached to TemplateControl, such as FilterCell's, fire while
' editing.
#Region " Imports "

Imports Xceed.Grid
Imports Xceed.Utils
Imports Xceed.Editors
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Viewers
Imports Xceed.UI

#End Region

Friend Class FilterEditor
    Inherits ComboBoxEditor

#Region " Construction "

    Public Sub New()
        AddHandler Me.TemplateControl.QueryImage, AddressOf Me.TemplateControl_QueryImage
    End Sub

#End Region

#Region " Public Properties "

    Public Property AnyImage() As Image
        Get
            Return m_anyImage
        End Get
        Set(ByVal value As Image)
            m_anyImage = value
        End Set
    End Property

#End Region

#Region " Overrides "

    Protected Overrides ReadOnly Property CreateControlMode() As Xceed.Grid.CreateControlMode
        Get
            Return Xceed.Grid.CreateControlMode.Shared
        End Get
    End Property

    Protected Overrides Function CreateControl() As Control
        Return MyBase.TemplateControl
    End Function

#End Region

#Region " EventHandlers "

    Private Sub TemplateControl_QueryImage(ByVal sender As Object, ByVal e As Xceed.Editors.QueryImageEventArgs)
        ' An image that is already set is left alone; AnyImage only fills the gap.
        If Not e.Image Is Nothing Then
            Return
        End If

        Dim comboBox As WinComboBox = DirectCast(sender, WinComboBox)
        Dim key As FilterKey = CType(IIf(TypeOf comboBox.SelectedValue Is FilterKey, comboBox.SelectedValue, Nothing), FilterKey)

        If (Not key Is Nothing AndAlso (Not m_anyImage Is Nothing)) AndAlso (key.FilterKeyType = FilterKeyType.AnyValue) Then
            e.Image = m_anyImage
        End If

    End Sub

#End Region

#Region " Fields "

    Private m_anyImage As Image

#End Region

End Class
