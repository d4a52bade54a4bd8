Namespace LicenseServer

   ''' <summary>
   ''' Each delegate is the callback type for the Completed event of the matching asynchronous
   ''' LicenseServer web method.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub LicenseUseRequestCompletedEventHandler(ByVal sender As Object, ByVal e As LicenseUseRequestCompletedEventArgs)

   ''' <summary>
   ''' The attribute marks this as tool-generated, so regenerating the reference overwrites hand
   ''' edits.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub PurgeUsersCompletedEventHandler(ByVal sender As Object, ByVal e As PurgeUsersCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub RemoveUserCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveUserCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub ShowUsersCompletedEventHandler(ByVal sender As Object, ByVal e As ShowUsersCompletedEventArgs)

End Namespace
