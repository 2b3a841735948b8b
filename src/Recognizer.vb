' Recognizes maker names in Office text and tags every occurrence. The constructor downloads all
' makers once and keeps their ids and names in recognizedWords. Recognize then searches each text
' it is given for every name, without regard to case, and commits one tag per hit with the maker
' id in the property bag, which Action.InvokeVerb reads back. The class also holds the tag name,
' property keys and registry paths that Action shares. Its COM register and unregister functions
' hand off to FileRegistration, and unregistering also removes the configuration key tree.
Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports SmartTagLib

''' <summary>
''' FileRegistration.HandleReg names this class's registry key after the Guid.
''' </summary>
<Guid("9E366C28-D455-4a71-BC54-93AA821FD925"), _
 ProgId("LorbeVoSmartTag.Recognizer"), _
 ComVisible(True) _
 > _
Public Class Recognizer : Implements ISmartTagRecognizer

	'リコグナイザが認識した単語の一覧
	Private recognizedWords As Hashtable

	' スマートタグid
	Public Const SMART_TAG_NAME As String = "urn:lorbevo-com:dealing#maker"

	' プロパティバックの製造元idのキー
	Public Const PROPERTY_KEY_MAKER_ID As String = "MakerID"

	' プロパティバックのwebサービスアドレスのキー
	Public Const PROPERTY_KEY_WEB_SERVICE_URL_ID As String = "WebServiceURL"

	' レジストリパス
	Public Const REG_CONF_KEY_ROOT_PATH As String = "SOFTWARE\Microsoft\Office XP Web Service Toolkit Demokit"
	''' <summary>
	''' This Client key sits under the root path, so deleting the root in Unregister removes it as
	''' well.
	''' </summary>
	Public Const REG_CONF_KEY_PATH As String = "SOFTWARE\Microsoft\Office XP Web Service Toolkit Demokit\Client"

	' レジストリ差込先
	Public Const REG_CONF_WEB_SERVICE_URL As String = "WebServiceURL"

	''' <summary>
	''' The web service is called while the object is being built, so an unreachable service makes
	''' construction throw.
	''' </summary>
	Public Sub New()

		'LorbeVoのWebサービスを利用してDBからキーの一覧を取得

		'リコグナイザ処理
		Dim dealingWebService As New OwstkDemo.LorbeVo.Dealing()
		Dim maker As OwstkDemo.LorbeVo.Maker
		Dim makers() As OwstkDemo.LorbeVo.Maker

		'  webserviceのurlを取得する
		Dim RegConfKey As Microsoft.Win32.RegistryKey = _
			Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REG_CONF_KEY_PATH)

		' レジストリより取得できた場合
		If (Not (RegConfKey Is Nothing)) Then
			' urlにレジストリより取得した値を設定
		    dealingWebService.Url = _
		      CType(RegConfKey.GetValue(REG_CONF_WEB_SERVICE_URL, _
		        dealingWebService.Url), String)
			RegConfKey.Close()
		 End If
		 
		' This is a synchronous SOAP call made once per instance; the word list is not refreshed
		' afterwards.
		makers = dealingWebService.GetMakers()

		recognizedWords = New Hashtable()

		'リコグナイザが認識するワードを追加
		For Each maker In makers
			' The id is the key and the name is the value. Hashtable.Add throws if two makers
			' share an id.
			recognizedWords.Add(maker.Id, maker.Name)
		Next maker

	End Sub

    Public ReadOnly Property Desc(ByVal LocaleID As Integer) As String Implements ISmartTagRecognizer.Desc
        Get
            '   リコグナイザの動作に関する詳しい説明
			Return "リコグナイザの動作に関する詳しい説明"
        End Get
    End Property

	Public ReadOnly Property Name(ByVal LocaleID As Integer) As String Implements ISmartTagRecognizer.Name
		Get
			'   リコグナイザの動作を反映した短いタイトル (リコグナイザのコンボ ボックスに表示)
			Return "LorbeVo Demo 製造元情報スマートタグ"
		End Get
	End Property

	Public ReadOnly Property ProgId() As String Implements ISmartTagRecognizer.ProgId
		Get
			' リコグナイザをインストールするためにアセンブリへの登録時に
			' 使用した PROG ID を返す必要があります
			Return "LorbeVoSmartTag.Recognizer"
		End Get
	End Property

	''' <summary>
	''' Each maker name is searched in turn, and every occurrence gets its own tag and property bag.
	''' </summary>
	Public Sub Recognize(ByVal strText As String, ByVal DataType As SmartTagLib.IF_TYPE, ByVal LocaleID As Integer, ByVal RecognizerSite As SmartTagLib.ISmartTagRecognizerSite) Implements ISmartTagRecognizer.Recognize

		'リコグナイズ処理
		'可能性のある単語をすべて取得（ユーザはEXCELでは、可能性のある単語に対し下線が引かれるようにする）
		'ここでは動作を分かりやすくするため、リストに登録されている単語をすべて取得するものとする
		Dim makerId, inStart, inLength As Integer
		Dim strMakerName, strPropertyValue As String
		Dim propertyBag As ISmartTagProperties

		'リストに登録されているワードを含む文字列をすべて取得
		For Each makerId In recognizedWords.Keys

			strMakerName = CType(recognizedWords(makerId), String)

			' InStr returns a position starting at 1, or 0 when the name is absent.
			' CompareMethod.Text makes the match ignore case.
			inStart = InStr(strText, strMakerName, CompareMethod.Text)
			inLength = strMakerName.Length()
			strPropertyValue = ""

			' For example, with text "ABC and ABC" and name "ABC", the hits are at 1 and 9. The
			' next search starts at 12, past the end, and returns 0, which ends the loop.
			While inStart > 0
				' The data type label is worked out only at the first hit for each maker name.
				If (strPropertyValue = "") Then
					Select Case DataType
						Case IF_TYPE.IF_TYPE_CELL
							strPropertyValue = "IF_TYPE_CELL"
						Case IF_TYPE.IF_TYPE_CHAR
							strPropertyValue = "IF_TYPE_CHAR"
						Case IF_TYPE.IF_TYPE_PARA
							strPropertyValue = "IF_TYPE_PARA"
						Case IF_TYPE.IF_TYPE_REGEXP
							strPropertyValue = "IF_TYPE_REGEXP"
						Case IF_TYPE.IF_TYPE_SINGLE_WD
							strPropertyValue = "IF_TYPE_SINGLE_WD"
					End Select
				End If
				' Each commit gets a fresh bag, so tags never share properties.
				propertyBag = RecognizerSite.GetNewPropertyBag()
				propertyBag.Write("DataType", strPropertyValue)
				propertyBag.Write("Text", strText)
				propertyBag.Write("LocaleID", CStr(LocaleID))

				' プロパティパック
				propertyBag.Write(PROPERTY_KEY_MAKER_ID, makerId.ToString())

				' The position from InStr, starting at 1, and the name length mark the span that
				' is tagged.
				RecognizerSite.CommitSmartTag(SMART_TAG_NAME, inStart, inLength, propertyBag)

				' Searching again from just past the hit means overlapping occurrences are not
				' tagged.
				inStart = InStr(inStart + inLength, strText, strMakerName, CompareMethod.Text)
			End While
		Next makerId
		
	End Sub

	''' <summary>
	''' With one smart tag, SmartTagName and SmartTagDownloadURL ignore their SmartTagID argument.
	''' </summary>
	Public ReadOnly Property SmartTagCount() As Integer Implements ISmartTagRecognizer.SmartTagCount
		Get
			Return 1
		End Get
	End Property

	''' <summary>
	''' An empty string means no download page is offered.
	''' </summary>
	Public ReadOnly Property SmartTagDownloadURL(ByVal SmartTagID As Integer) As String Implements ISmartTagRecognizer.SmartTagDownloadURL
		Get
			' リコグナイザによる認識の対象となるスマート タグをホストする HTML ページが含まれた
			' サーバーへの URL を返します
			Return ""
		End Get
	End Property

	Public ReadOnly Property SmartTagName(ByVal SmartTagID As Integer) As String Implements ISmartTagRecognizer.SmartTagName
		'   リコグナイザがサポートするスマート タグのローカライズされていないスマート タグ ID を返します
		Get
			Return SMART_TAG_NAME
		End Get
	End Property

	'レジストリに登録する
	<ComRegisterFunction()> _
	Public Shared Sub Register(ByVal RegKey As String)
		'アドイン自身を登録
		'あらかじめ、
		'アドインがスマートタグであることを登録しておく必要がある
		'   すべてのユーザ：”HKEY_LOCAL_MACHINE\Software\Microsoft\Office\Common\Smart Tag\Actions”
		'   ログインユーザー：”HKEY_CURRENT_USER\Software\Microsoft\Office\Common\Smart Tag\Actions”
		FileRegistration.RegSmartTag(RegKey, True)
	End Sub

	'レジストリから除外する
	<ComUnregisterFunction()> _
	Public Shared Sub Unregister(ByVal RegKey As String)
		' This runs when the assembly is unregistered from COM. It first removes the Office
		' entries and then removes the machine configuration tree that holds the service URL.
		FileRegistration.RegSmartTag(RegKey, False)

		'  webserviceのurlを格納したキー自身を消去する
		Dim RegConfRootKey As Microsoft.Win32.RegistryKey = _
			Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REG_CONF_KEY_ROOT_PATH)
		' The key is opened only to test that it exists, and it is closed before DeleteSubKeyTree,
		' which throws when the tree is absent.
		If (Not (RegConfRootKey Is Nothing)) Then
			RegConfRootKey.Close()
			Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(REG_CONF_KEY_ROOT_PATH)
		End If

	End Sub


End Class
