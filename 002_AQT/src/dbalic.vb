''' <summary>
''' Shows a license agreement in a text box and makes the user choose between two buttons before the
''' dialog can close. The two Boolean fields carry that choice from the button handlers to the
''' FormClosing handler. Load resets both fields and fills the text, each button sets them and then
''' calls Close, and FormClosing reads them to decide the outcome. A close without a button press is
''' cancelled, a decline ends the whole application, and only an acceptance lets the form close
''' normally so that whoever showed it can continue.
''' </summary>
Friend Class dbalic
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' True only after Command1 is clicked. FormClosing reads it once a button has been pressed:
	''' False there runs End, which stops the whole program instead of just closing this form.
	''' </summary>
	Private accepted As Boolean
	''' <summary>
	''' Gate for FormClosing. Until a button handler sets it, every close attempt is cancelled,
	''' including the title-bar close box and Alt+F4.
	''' </summary>
	Private clicked_on_button As Boolean
	
	''' <summary>
	''' Accept path. It must set both flags before calling Close.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		' Close raises FormClosing before it returns, and that handler reads these flags. If they
		' were set after Close, the close would be cancelled as if no button had been pressed.
		accepted = True
		clicked_on_button = True
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Decline path. It ends the application rather than returning a result to the code that showed
	''' the form.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		accepted = False
		' With clicked_on_button True and accepted False, the FormClosing raised by Close below
		' takes its End branch. The process therefore terminates during that call.
		clicked_on_button = True
		' From here on, any runtime error is ignored and execution moves to the next statement.
		' This lets control reach the End statement even if Close or DoEvents raises an error.
		On Error Resume Next
		Me.Close()
		' Processes pending window messages before the End statement that follows. That End
		' terminates the program if control ever returns from Close.
		System.Windows.Forms.Application.DoEvents()
		End
		
	End Sub
	
	''' <summary>
	''' Runs each time the form loads. It resets both flags so a new showing starts with no choice
	''' made, then builds the agreement text.
	''' </summary>
	Private Sub dbalic_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim s As String
		' Called before the assignments below, so any text it puts into Label3 or Text1 is
		' replaced by them.
		Call initialise_form(Me, False)
		' Both flags start False, so until a button is pressed FormClosing cancels every close.
		accepted = False
		clicked_on_button = False
		Label3.Text = "Copyright 1999-2024 by Zalvitra Associates Ltd, All rights reserved"
		' The agreement is built in one string and assigned once at the end. Chr(13) & Chr(10) is
		' a carriage return plus line feed, the line break a Windows text box needs; a lone line
		' feed does not start a new line there.
		s = "END USER LICENSE AGREEMENT FOR ADVANCED QUERY TOOL VERSION 11" & Chr(13) & Chr(10)
		' An empty CR LF line goes before each capitalised section heading. A heading line
		' followed by its body gives the layout "HEADING", new line, text, blank line, next
		' heading.
		s = s & Chr(13) & Chr(10)
		s = s & "DEFINITIONS" & Chr(13) & Chr(10)
		s = s & "(a) ""Zalvitra"" means Zalvitra Associates Ltd and its suppliers and licensors, if any;" & Chr(13) & Chr(10)
		' Pieces without a trailing CR LF run on into one paragraph. Each such piece therefore
		' ends with a space, for example "which " before "may also include", or words would join.
		s = s & "(b) ""Software"" means version 11 of the Advanced Query Tool software program, which "
		s = s & "may also include documentation, associated media, printed materials, and online and electronic documentation;" & Chr(13) & Chr(10)
		s = s & "(c) ""Software Edition"" means the edition of the Software for which a license has been purchased; " & Chr(13) & Chr(10)
		s = s & "(d) ""You"" means the user of the Software;" & Chr(13) & Chr(10)
		s = s & "(e) ""Registered User"" means a user of the Software for whom a license has been purchased, either by themselves, their employer or by another party;" & Chr(13) & Chr(10)
		s = s & "(f) ""Proprietary Rights"" means all property in the Software and rights to patents, trade marks, service marks, "
		s = s & "trade names, inventions, trade secrets, copyright, moral rights, rights in a design, know-how, confidential information "
		s = s & "and all or any other intellectual property rights whether or not registered relating to the origin, manufacture, programming, "
		s = s & "operating and/or servicing of the Software and any related enhancements or modifications;" & Chr(13) & Chr(10)
		s = s & "(g) ""License Key"" is an unlock key issued to a Registered User upon receipt of payment." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "GENERAL" & Chr(13) & Chr(10)
		s = s & "The right to use the Software under the terms of this EULA is granted only when:" & Chr(13) & Chr(10)
		s = s & "- in the case of the Software being ordered by a Purchase Order, the appropriate invoice has been paid in full and the Purchase Order has not been cancelled or withdrawn " & Chr(13) & Chr(10)
		s = s & "- in the case of the Software being ordered on-line, no charge-back of the purchase has been initiated" & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "EVALUATION USAGE" & Chr(13) & Chr(10)
		' A doubled CR LF inside a section leaves a blank line between two paragraphs of the same
		' section.
		s = s & "If You are not a Registered User, You may use the Software only for evaluation and trial purposes. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "You may use the Software for a period of up to 30 days from the date of installation. After this period, You must purchase a license "
		s = s & "of the Software or remove it from your computer." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "REGISTERED USAGE" & Chr(13) & Chr(10)
		s = s & "If You are a Registered User, Zalvitra grants You a non-exclusive, non-transferable license to use the Software, "
		s = s & "without the right to grant sublicenses." & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		' Sentences ending with a single CR LF start the next sentence on a new line with no blank
		' line between them. A double CR LF leaves an empty line.
		s = s & "You may use the Software on multiple devices, and against multiple databases, as long as it is used only by Yourself." & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "Unless Your organization is issued with a Single Key License, your License Key may be used only by You. "
		s = s & "If any person other than You uses the License Key, "
		s = s & "either deliberately or inadvertently, then this agreement is being violated." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "SINGLE-KEY LICENSE" & Chr(13) & Chr(10)
		s = s & "Your organization may be issued with a Single-Key License. That license will state the number of "
		s = s & "Registered Users who may use the License Key. The number of users using the License Key "
		s = s & "may not exceed this number. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "If a Registered User permanently leaves your organization, or no longer requires the use of AQT, your organization may assign their license to another employee." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "PRODUCT DELIVERY" & Chr(13) & Chr(10)
		s = s & "Upon receipt of payment, You will be emailed a Proof of Entitlement of your license. The Proof of "
		s = s & "Entitlement will specify the Software Edition for which you are licensed and the License Key for the Software." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "EDITIONS" & Chr(13) & Chr(10)
		s = s & "There are two editions of the Software; both editions are subject to this Agreement. The first edition is the Standard "
		s = s & "Edition of the Software, the second edition is the Extended Edition. The Proof of Entitlement letter states the "
		s = s & "Software Edition to which You are licensed. When You install, upgrade, register or use any edition of the Software, "
		s = s & "You are reaffirming that You are bound by the terms of this Agreement. " & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "ACTIVATION" & Chr(13) & Chr(10)
		s = s & "Unless your license is managed by a License Server, your License Key must be Activated in order for the Software to be fully functional. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "You must Deactivate the License Key prior to removing the Software or License Key from a machine." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "LICENSE SERVER" & Chr(13) & Chr(10)
		s = s & "Your organization may choose to manage its licenses using a License Server. In this case, the "
		s = s & "Software will only be fully functional while Your use of the Software is authorized by the License Server." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "OWNERSHIP" & Chr(13) & Chr(10)
		s = s & "Zalvitra Associates retains all Proprietary Rights in and to the Software and all copies thereof. All rights not specifically "
		s = s & "granted in this Agreement, including Federal and International Copyrights, are reserved by Zalvitra. The purchased license "
		s = s & "gives You limited license to use the Software. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "The Software is protected by copyright and other intellectual property laws and by international treaties. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "You acknowledge that the Proprietary Rights in the Software belong to Zalvitra and You will not dispute such ownership." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "PROHIBITIONS" & Chr(13) & Chr(10)
		s = s & "You may not do any of the following:" & Chr(13) & Chr(10)
		' List items start with " - " and each ends in CR LF, so every item sits on its own line.
		s = s & " - translate, reverse engineer, decompile, disassemble, or otherwise reduce the Software to a human-perceivable form," & Chr(13) & Chr(10)
		s = s & " - modify or create derivative works based on the Software," & Chr(13) & Chr(10)
		s = s & " - rent, lease, sublicense or otherwise transfer rights to the Software," & Chr(13) & Chr(10)
		s = s & " - remove any proprietary notices or labels on or from the Software," & Chr(13) & Chr(10)
		s = s & " - disclose your License Key to any third party nor allow any third party to have access to or use of your License Key." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "SERVICES EXCLUDED" & Chr(13) & Chr(10)
		s = s & "No services for implementation, installation, development and/or training are included with a license purchase." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "CONFIDENTIALITY" & Chr(13) & Chr(10)
		s = s & "To the extent that Zalvitra has access to information provided by You or otherwise available as a result of Your "
		s = s & "using or activating the Software, Zalvitra acknowledges and agrees that such information is highly confidential and "
		s = s & "private in nature and agrees to hold such information in the strictest of confidence, and to protect such information. "
		s = s & "Zalvitra shall not use or disclose such information without Your prior written consent. " & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "LIMITED WARRANTY AND DISCLAIMER" & Chr(13) & Chr(10)
		s = s & "Zalvitra warrants that, for a period of ninety (90) days from the date of purchase (as evidenced by a copy of "
		s = s & "Your receipt) when used with a recommended hardware configuration, the Software will perform in substantial "
		s = s & "conformance with the documentation supplied with the Software.  Zalvitra also warrants that the Software and "
		s = s & "Your use of the Software does not and will not knowingly infringe the intellectual property rights of any third party." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "NO OTHER WARRANTY" & Chr(13) & Chr(10)
		s = s & "Except as set forth in the foregoing limited warranty, Zalvitra disclaims all other warranties, "
		s = s & "either expressed or implied, or otherwise including the warranties of merchantability and fitness for a particular "
		s = s & "purpose. Also, there is no warranty of non-infringement, title or quiet enjoyment. If applicable law implies any "
		s = s & "warranties with respect to the Software, all such warranties are limited in duration to ninety (90) days from the "
		s = s & "date of delivery. No oral or written information or advice given by Zalvitra, its dealers, distributors, agents or "
		s = s & "employees shall create a warranty or in any way increase the scope of this warranty." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		' Starts a separate paragraph within the previous section, not a new heading. The empty
		' line before it comes from the preceding line.
		s = s & "(USA only) Some states do not allow the exclusion of implied warranties, so the above exclusion may not "
		s = s & "apply to You. This warranty gives You specific legal rights and You may also have other legal rights that vary from state to state." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "LIMITATION OF LIABILITY" & Chr(13) & Chr(10)
		s = s & "In no event will Zalvitra be liable for direct, indirect, special, incidental, cover, or consequential damages arising "
		s = s & "out of the use of or inability to use the Software or user documentation, even if advised of the possibility of such "
		s = s & "damages.  In no case shall Zalvitra's liability exceed the license fee paid by You for the Software." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "CANCELLATION OF LICENSE" & Chr(13) & Chr(10)
		s = s & "If the purchase of the license is cancelled or reversed then this agreement is Terminated. You must remove the "
		s = s & "Software from your computer and destroy all copies of the License Key." & Chr(13) & Chr(10)
		s = s & "A license may be cancelled in some other circumstances. These include, but are not limited to, the license "
		s = s & "being superseded or replaced. In this case You will receive a Notification of Surrender of License letter from Zalvitra. "
		s = s & "Upon receipt of such letter, You must remove the License Key from all machines and destroy all copies of the License Key." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "TERMINATION" & Chr(13) & Chr(10)
		s = s & "The license will terminate automatically if You fail to comply with the limitations described herein and do not cure "
		s = s & "such failure within thirty (30) days of becoming aware of such failure. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "This license is effective until terminated. You may terminate it at any time. " & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "You agree that upon license termination You will destroy this Software, including the License Key and Proof of "
		s = s & "Entitlement letter, all support files generated by the Software, all copies, functionally-equivalent derivatives, and "
		s = s & "all portions and modifications thereof in any form." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "BASIS OF BARGAIN" & Chr(13) & Chr(10)
		s = s & "The Limited Warranty and Disclaimer and Limitation of Liability set forth above are fundamental elements of the "
		s = s & "basis of this Agreement. Zalvitra would not be able to provide the Software on an economic "
		s = s & "basis without such limitations." & Chr(13) & Chr(10)
		s = s & Chr(13) & Chr(10)
		s = s & "NO VARIATION" & Chr(13) & Chr(10)
		' The pieces up to the double CR LF further down form a single paragraph. Their trailing
		' spaces keep the sentences apart.
		s = s & "No variation of any of these Terms shall be effective unless in writing and signed by Zalvitra and You. "
		s = s & "No action or communication of Zalvitra, other than an express written waiver, may be construed as a waiver "
		s = s & "of any clause of this agreement. In the event that Zalvitra waives any specific part of this agreement, such "
		s = s & "fact does not mean that any other part is waived. In the event of any inconsistency between the terms in "
		s = s & "this agreement and the terms contained in any purchase order or other communication sent by You, the terms "
		s = s & "of this agreement shall prevail." & Chr(13) & Chr(10) & Chr(13) & Chr(10)
		s = s & "This agreement, its validity and effect, shall be interpreted under and governed by the laws of New Zealand "
		' The last piece has no trailing CR LF, so the text ends on its final sentence without an
		' empty line after it.
		s = s & "and be subject to the exclusive jurisdiction of the New Zealand courts."
		' Assigning the finished string in one step updates the text box once, rather than after
		' every piece.
		Text1.Text = s
		
	End Sub
	
	Private Sub dbalic_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
	End Sub
	
	''' <summary>
	''' Decides every close attempt. There are three cases: no button pressed cancels the close and
	''' prompts; declined runs End, which stops the program; accepted lets the close go ahead.
	''' </summary>
	Private Sub dbalic_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Example: the user clicks the close box right after the form opens. clicked_on_button is
		' still False from Load, so Cancel is set and the form stays open with its text intact.
		If Not clicked_on_button Then
			e.Cancel = True
			' Shown on every cancelled attempt. The user can leave only through one of the two
			' button handlers, since they are the only code that sets clicked_on_button.
			MsgBox("Click on either Accept or Do Not Accept")
		ElseIf Not accepted Then 
			End 
		End If
	End Sub
End Class
