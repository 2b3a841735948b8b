' スタンドイン: ホスト（ワープロ・表計算）のスマートタグ型ライブラリ SmartTagLib の代わり。
' COM のないここでは、Recognizer と Action が実装・呼び出すメンバだけを宣言する。

Public Enum IF_TYPE
	''' <summary>
	''' Members here take the values 0 to 4, unlike SmartTagLib, where they are the flags 1, 2, 4, 8
	''' and 16.
	''' </summary>
	IF_TYPE_CHAR
	IF_TYPE_SINGLE_WD
	IF_TYPE_REGEXP
	IF_TYPE_PARA
	IF_TYPE_CELL
End Enum

' ホストが渡すプロパティバック
Public Interface ISmartTagProperties
	Function Read(ByVal Key As String) As String
	Sub Write(ByVal Key As String, ByVal Value As String)
End Interface

' ホストが Recognize に渡すサイト
Public Interface ISmartTagRecognizerSite
	Function GetNewPropertyBag() As ISmartTagProperties
	Sub CommitSmartTag(ByVal strSmartTagType As String, ByVal Start As Integer, ByVal Length As Integer, ByVal Properties As ISmartTagProperties)
End Interface

Public Interface ISmartTagRecognizer
	ReadOnly Property Desc(ByVal LocaleID As Integer) As String
	ReadOnly Property Name(ByVal LocaleID As Integer) As String
	ReadOnly Property ProgId() As String
	Sub Recognize(ByVal strText As String, ByVal DataType As IF_TYPE, ByVal LocaleID As Integer, ByVal RecognizerSite As ISmartTagRecognizerSite)
	ReadOnly Property SmartTagCount() As Integer
	ReadOnly Property SmartTagDownloadURL(ByVal SmartTagID As Integer) As String
	ReadOnly Property SmartTagName(ByVal SmartTagID As Integer) As String
End Interface

Public Interface ISmartTagAction
	ReadOnly Property Desc(ByVal LocaleID As Integer) As String
	Sub InvokeVerb(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal Target As Object, ByVal Properties As ISmartTagProperties, ByVal strText As String, ByVal Xml As String)
	ReadOnly Property Name(ByVal LocaleID As Integer) As String
	ReadOnly Property ProgId() As String
	ReadOnly Property SmartTagCaption(ByVal SmartTagID As Integer, ByVal LocaleID As Integer) As String
	ReadOnly Property SmartTagCount() As Integer
	ReadOnly Property SmartTagName(ByVal SmartTagID As Integer) As String
	ReadOnly Property VerbCount(ByVal SmartTagName As String) As Integer
	ReadOnly Property VerbID(ByVal SmartTagName As String, ByVal VerbIndex As Integer) As Integer
	ReadOnly Property VerbNameFromID(ByVal VerbID As Integer) As String
	ReadOnly Property VerbCaptionFromID(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As String
End Interface
