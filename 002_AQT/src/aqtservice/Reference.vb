Namespace aqtservice

   ''' <summary>
   ''' Callback types for the Completed events of the asynchronous aqtservice web methods, one per
   ''' method.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub ActivateCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateCompletedEventArgs)

   ''' <summary>
   ''' The attribute marks this as tool-generated, so regenerating the reference overwrites hand
   ''' edits.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub DeActivateCompletedEventHandler(ByVal sender As Object, ByVal e As DeActivateCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub GetActivationsCompletedEventHandler(ByVal sender As Object, ByVal e As GetActivationsCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub GetUpgradeCodeCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpgradeCodeCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub GetUsersCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsersCompletedEventArgs)

   ''' <summary>
   ''' The lower-case names come from the web method names and must stay as they are to match the
   ''' proxy.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub aqtuseCompletedEventHandler(ByVal sender As Object, ByVal e As aqtuseCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub checkCurrentVersionCompletedEventHandler(ByVal sender As Object, ByVal e As checkCurrentVersionCompletedEventArgs)

   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")> _
   Public Delegate Sub uqtlicCompletedEventHandler(ByVal sender As Object, ByVal e As uqtlicCompletedEventArgs)

End Namespace
