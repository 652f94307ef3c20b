	
''' <summary>
''' Constants used for logging and comments.
''' </summary>
Public Module Constants

	''' <summary>
	''' Labels for logging and comments; ASSAY_STEP_PURPOSE is the spaced form of
	''' KEYWORD_ASSAY_STEP_PURPOSE below.
	''' </summary>
	Public Const ASSAY_STEP As String = "Assay Step"

	Public Const ASSAY_STEP_PURPOSE As String = "Assay Step Purpose"

	Public Const CYCLE_TYPE As String = "Cycle Type"

	Public Const KEYWORD_ASSAY_STEP_PURPOSE As String = "AssayStepPurpose"

	''' <summary>
	''' Held as the String "True", not as a Boolean.
	''' </summary>
	Friend Const EVAL_METHOD_ALLOW_PUBLISH As String = "True"

	Friend Const EVAL_METHOD_DISPLAY_TYPE_NAME As String = "Evaluation Method"

	''' <summary>
	''' Cancel prompts for the wizard: one for creating a new item, one for editing an existing
	''' item.
	''' </summary>
	Public Const WIZARD_CANCEL_CREATE As String = "Do you really want to cancel? The evaluation item will not be created."
	Public Const WIZARD_CANCEL_EDIT As String = "Do you really want to cancel? Any changes you have made will be lost."

	Friend Const _FILE_MODIFIED_OUTSIDE_GXP As String = "The file has been modified outside the GxP environment. Previously logged changes have been lost."

	Friend Const INSUFFICIENT_ACCESS_RIGHTS As String = "Your access level is BIAuser. You are not authorized to open this file."

	''' <summary>
	''' HEAD markup that declares ISO-8859-1 encoding and a stylesheet: Arial, 10pt text throughout,
	''' an 11pt bold h1, fixed widths for section and subtable tables, and white, left-aligned
	''' header cells.
	''' </summary>
	Friend Const EVALUATION_METHOD_HTML_HEADER As String = "<HEAD><META " & _
	"http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1""></META>" & _
	"<style>" & _
		"html{font-family: Arial;}" & _
		"h1{font-weight: bold; font-size: 11pt; margin-top: 5px; padding-top: 0px; margin-bottom: 0px; padding-bottom: 0px;}" & _
		"h2{font-size: 10pt;}" & _
		"h3{font-size: 10pt;}" & _
		"h4{font-size: 10pt;}" & _
		"body{font-size: 10pt;}" & _
		"table{font-size: 10pt}" & _
		"table.section{width:400} " & _
		"table.subtable{width:300} " & _
		"table.information{width:100%}" & _
		"text{white-space: pre;} " & _
		"th{font-size:10pt;color:black;background:white;text-align:left}" & _
		"th.section{font-size:10pt;color:black;background:white;text-align:left}" & _
		"th.largeSubHeader{color:black;background:white;font-size:10pt;}" & _
		"th.subHeader{color:black;background:white;font-size:10pt;}" & _
	"</style>" & _
	"</HEAD>"
	''' <summary>
	''' A numeric entity for a non-breaking space; the numeric form also parses in XML, where
	''' &amp;nbsp; is not predefined.
	''' </summary>
	Public Const HTML_SPACE As String = "&#160;"
	''' <summary>
	''' Written as an opening and closing hr pair, so the separator is also well-formed XML.
	''' </summary>
	Public Const HTML_EVAL_ITEM_SEPARATOR As String = "<hr></hr>"

End Module
