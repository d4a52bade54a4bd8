Imports Xceed.Grid
Imports Xceed.Editors
Imports System.Windows.Forms

''' <summary>
''' The XceedUnifiedLook class provides a set of common properties and methods for implementing a unified
''' look in a product created with the Xceed SmartGrid and Editors for WinForms.
''' </summary>
Public Class XceedUnifiedLook

#Region "Constructor"

   Public Sub New()
   End Sub

#End Region


#Region "Public Methods"

   ''' <summary>
   ''' userControl must not be Nothing. The form is returned unshown and the caller owns it.
   ''' </summary>
   Public Shared Function GetStartUpForm(userControl As Control, title As String) As Form

      userControl.Dock = DockStyle.Fill

      Dim form As New Form()

      ' We must suspend the form to be able to set its properties without
      ' creating an overhead of calculations.

      form.SuspendLayout()

      'Properties that manages the general form visual aspect
      form.BackColor = Color.White
      form.ForeColor = Color.Black

      'Because the user control is created without knowing the size of the control,
      'the DockStyle.Fill value assures that the control fills all the space necessary.
      form.Controls.Add(userControl)

      form.StartPosition = FormStartPosition.WindowsDefaultLocation

      ' The Padding property set the amount of blank space that separates the user control from the form.
      ' It looks more appealing with a minimum of space.
      form.DockPadding.All = 8

      ' The default size is set to 800 * 574 because it typically allows the displaying of the control in VGA format.
      form.Font = New Font("Verdana", 8.25F)
      ' The padding is added to the requested client area. For example, 800 + 8 + 8 = 816 wide and
      ' 574 + 8 + 8 = 590 high.
      form.ClientSize = New Size(800 + form.DockPadding.Left + form.DockPadding.Right, 574 + form.DockPadding.Top + form.DockPadding.Bottom)
      ' Copies the outer size, border included, so the window can never shrink below its starting
      ' size.
      form.MinimumSize = form.Size

      form.Text = title

      ' False defers the layout pass until the form is first shown.
      form.ResumeLayout(False)

      Return form

   End Function

#End Region

End Class
