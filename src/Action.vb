' Implements the smart tag action that runs when the user picks a verb on a recognized maker name.
' InvokeVerb reads the maker id that Recognizer.Recognize wrote into the property bag. It fetches
' that maker's record from the dealing web service, using the registry URL when present, and then
' opens the homepage, starts an Outlook mail, starts an Outlook appointment or shows a message
' box. Verb captions come from menuList, which GetMenuList builds on first use and indexes by verb
' ID minus one. VerbCount is that array's length and VerbID passes the index through, so the verb
' IDs line up with the MENU_ID constants.
Imports System
Imports System.Runtime.InteropServices
Imports SmartTagLib

''' <summary>
''' FileRegistration.HandleReg reads this Guid to name the registry key, and the ProgId must match
''' the string returned by the ProgId property.
''' </summary>
<Guid("E0B2376A-CC1D-4c50-9B8D-22015D0B2977"), _
 ProgId("LorbeVoSmartTag.Action"), _
 ComVisible(True) _
 > _
Public Class Action : Implements ISmartTagAction


	' 製造業情報リストボックス選択項目（先頭を１とする）
	Const MENU_ID_DISP_HOMEPAGE As Integer = 1

	' 先頭以外は以降で順番にインクリメント
	Const MENU_ID_SEND_PERSON_MAIL As Integer = 2
	Const MENU_ID_DISP_CALENDAR As Integer = 3
	Const MENU_ID_DISP_DETAIL As Integer = 4


	''' <summary>
	''' Caption cache filled once by GetMenuList; slot n-1 holds the caption of the verb whose
	''' MENU_ID is n, so MENU_ID_DISP_CALENDAR = 3 sits at index 2.
	''' </summary>
	Private menuList() As String
	
	
    Public ReadOnly Property Desc(ByVal LocaleID As Integer) As String Implements ISmartTagAction.Desc
		Get
            '   リコグナイザの動作に関する詳しい説明
            Return "リコグナイザの動作に関する詳しい説明"
        End Get
    End Property

	''' <summary>
	''' The order is: read the id, resolve the endpoint, call GetMaker, then branch on VerbID. The
	''' web call happens before the branch, so a VerbID matching none of the four constants still
	''' costs one round trip and then does nothing.
	''' </summary>
	Public Sub InvokeVerb(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal Target As Object, ByVal Properties As ISmartTagProperties, ByVal strText As String, ByVal Xml As String) Implements ISmartTagAction.InvokeVerb

		Dim makerId As Integer

		'プロパティバックから製造業idを取得
		makerId = CType(Properties.Read(Recognizer.PROPERTY_KEY_MAKER_ID), Integer)

		'スマートタグidにより処理を変更する
		' サーバー側への問い合わせアクション処理（製造元情報）
		'LorbeVoのWebサービスを利用してDBから取得

		'リコグナイザ処理
		Dim dealingWebService As New OwstkDemo.LorbeVo.Dealing()
		' Endpoint rule: a WebServiceURL value under the machine Client key replaces the default
		' from the Dealing constructor. A missing value makes GetValue return the current Url, and
		' a missing key skips the block, so the default stays in both cases.
		Dim maker As OwstkDemo.LorbeVo.Maker

		'  webserviceのurlを取得する
		Dim RegConfKey As Microsoft.Win32.RegistryKey = _
			Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Recognizer.REG_CONF_KEY_PATH)

		' レジストリより取得できた場合
		If (Not (RegConfKey Is Nothing)) Then
			' urlにレジストリより取得した値を設定
		    dealingWebService.Url = _
		      CType(RegConfKey.GetValue(Recognizer.REG_CONF_WEB_SERVICE_URL, _
		        dealingWebService.Url), String)
			RegConfKey.Close()
		End If

		' A synchronous SOAP call, so the host application waits here until the service replies.
		maker = dealingWebService.GetMaker(makerId)
			
		If VerbID = MENU_ID_DISP_HOMEPAGE Then
			' 企業のホームページを参照

			Dim homepage As Uri = GetHomepageUri(maker.Url)
			' GetHomepageUri returns Nothing for an empty, malformed or non-web address, and then
			' no browser is started.
			If homepage Is Nothing Then
				Return
			End If

			' The address is wrapped in quotes so that the browser receives it as a single
			' argument.
			System.Diagnostics.Process.Start("IExplore.exe", """" & homepage.AbsoluteUri & """")

			Return

		ElseIf VerbID = MENU_ID_SEND_PERSON_MAIL Then
			' 製造元担当者へメールを作成
			Dim oApp As New Outlook.Application()

			' CreateItem returns a plain Object, so it is cast to the item type that was asked
			' for.
			Dim objNewMail As Outlook.MailItem = _
				CType(oApp.CreateItem(Outlook.OlItemType.olMailItem), _
				Outlook.MailItem)
			' Only the recipient is filled in; the user completes and sends the mail from the
			' window opened by Display.
			objNewMail.To = maker.MailAddress

			objNewMail.Display()

			Return

		ElseIf VerbID = MENU_ID_DISP_CALENDAR Then
			' 製造元との打合せ予定の追加のためOutlookスケジュール表示
			Dim oApp As New Outlook.Application()

			Dim objNewItem As Outlook.AppointmentItem = _
				CType(oApp.CreateItem(Outlook.OlItemType.olAppointmentItem), _
				Outlook.AppointmentItem)

			' The appointment starts at the current time with high importance, and its subject is
			' the maker name followed by the fixed suffix.
			objNewItem.Start = DateTime.Now()
			objNewItem.Importance = Outlook.OlImportance.olImportanceHigh
			objNewItem.Subject = maker.Name & "との打ち合わせ"
			objNewItem.Display()

			Return

		ElseIf VerbID = MENU_ID_DISP_DETAIL Then
			' 製造元情報を取得
			' メッセージボックスに情報を表示させる
			Dim detailText As String
			' VB's & treats a Nothing string as empty, so a field the service left unset shows as
			' a blank line value rather than failing.
			detailText = "製造元: " & maker.Name & vbCrLf & _
				 "URL: " & maker.Url & vbCrLf & _
				 "担当者名: " & maker.ContactName & vbCrLf & _
				 "担当者メールアドレス: " & maker.MailAddress & vbCrLf & _
				 "所在地: " & maker.Address & vbCrLf & _
				 "電話番号: " & maker.Phone & vbCrLf & _
				 "FAX番号: " & maker.Fax & vbCrLf

			MsgBox(detailText, MsgBoxStyle.Information, "製造元情報")

			Return
		End If

	End Sub

	Public ReadOnly Property Name(ByVal LocaleID As Integer) As String Implements ISmartTagAction.Name
		Get
			Return "アクションの動作を反映した短いタイトル"
		End Get
	End Property

	''' <summary>
	''' This must equal the ProgId attribute on the class.
	''' </summary>
	Public ReadOnly Property ProgId() As String Implements ISmartTagAction.ProgId
		Get
			' アクションをインストールするためにアセンブリへの登録時に
			' 使用した Prog ID を返す必要があります
			Return "LorbeVoSmartTag.Action"
		End Get
	End Property

    Public ReadOnly Property SmartTagCaption(ByVal SmartTagID As Integer, ByVal LocaleID As Integer) As String Implements ISmartTagAction.SmartTagCaption
        Get
            '   ユーザ インターフェイスに使用する、指定されたロケールの SmartTagID のキャプション
			Return "製造元情報"
		End Get
	End Property

	''' <summary>
	''' With one smart tag, SmartTagCaption and SmartTagName ignore their SmartTagID argument.
	''' </summary>
	Public ReadOnly Property SmartTagCount() As Integer Implements ISmartTagAction.SmartTagCount
		Get
			' アクションがサポートするスマート タグの数を返す必要があります
			Return 1
		End Get
	End Property

    ''' <summary>
    ''' This shares the recognizer's tag name, which ties this action's verbs to the tags that
    ''' Recognizer commits.
    ''' </summary>
    Public ReadOnly Property SmartTagName(ByVal SmartTagID As Integer) As String Implements ISmartTagAction.SmartTagName
        Get
            '   アクションがサポートするスマート タグのローカライズされていないスマート タグ ID を返します
            Return Recognizer.SMART_TAG_NAME
        End Get
    End Property

    ''' <summary>
    ''' The count is 4, taken from the caption array so that it follows GetMenuList.
    ''' </summary>
    Public ReadOnly Property VerbCount(ByVal SmartTagName As String) As Integer Implements ISmartTagAction.VerbCount
        Get
            '   アクションによって提供される動詞の数を返します
			' 製造元情報を取得する
			Return GetMenuList().Length

		End Get
	End Property

    ''' <summary>
    ''' Returning the index unchanged makes verb IDs equal to the MENU_ID constants, given indexes
    ''' that start at 1 as the minus-one lookup in VerbCaptionFromID assumes.
    ''' </summary>
    Public ReadOnly Property VerbID(ByVal SmartTagName As String, ByVal VerbIndex As Integer) As Integer Implements ISmartTagAction.VerbID
        Get
            '   アクションがサポートするスマート タグの動詞 ID を返します
            ' For hints on how to localize applications, see the Office
            ' Smart Tag Software Development Kit (SDK)
			Return VerbIndex
		End Get
	End Property

    ''' <summary>
    ''' For example, the calendar verb (ID 3) gets the name "Verb3".
    ''' </summary>
    Public ReadOnly Property VerbNameFromID(ByVal VerbID As Integer) As String Implements ISmartTagAction.VerbNameFromID
        Get
            '   アクションを実行するコードで使用する、アクションがサポートする VerbID のローカライズされていない VerbID 名を返します
			Return "Verb" & VerbID.ToString()
		End Get
	End Property


	''' <summary>
	''' For example, VerbID 4 reads index 3, which is the caption for showing details.
	''' </summary>
	Public ReadOnly Property VerbCaptionFromID(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As String Implements ISmartTagAction.VerbCaptionFromID
		Get
			' アクションがサポートするスマート タグの VerbID のキャプションを返します。
			' また、アクションの動作を反映した短いタイトル、アクションの動作に関する詳しい説明、
			' およびスマート タグ ダイアログに表示されるテキストを返します

			' 製造元情報
			Return GetMenuList()(VerbID - 1)

		End Get
	End Property

	' ホームページのURLを http/https の絶対URLとして取得（それ以外は Nothing）
	Private Function GetHomepageUri(ByVal url As String) As Uri
		' Nothing, an empty string and a whitespace-only string all count as no homepage.
		If url Is Nothing OrElse url.Trim().Length = 0 Then
			Return Nothing
		End If

		Dim result As Uri
		Try
			' A string without a scheme, such as a bare host name, is not an absolute URI and
			' throws UriFormatException, which becomes Nothing here.
			result = New Uri(url.Trim())
		Catch ex As UriFormatException
			Return Nothing
		End Try

		' Schemes such as file or mailto are refused, so only http and https addresses ever reach
		' Process.Start.
		If result.Scheme <> Uri.UriSchemeHttp AndAlso result.Scheme <> Uri.UriSchemeHttps Then
			Return Nothing
		End If

		Return result
	End Function

	'リコグナイザ動作制限一覧取得
	Private Function GetMenuList() As String()

		' The array is built once per Action instance, and later calls return the same array.
		If menuList Is Nothing Then

			' The highest MENU_ID. A verb added after it must take its place here, or its assignment
			' below throws.
			Dim LAST_ID As Integer = MENU_ID_DISP_DETAIL
			' An upper bound of LAST_ID - 1 = 3 gives four slots, indexes 0 to 3.
			ReDim menuList(LAST_ID - 1)

			' 製造元ホームページを参照
			menuList(MENU_ID_DISP_HOMEPAGE - 1) = "ホームページを表示"

			' 製造元担当者メール作成メニュー
			menuList(MENU_ID_SEND_PERSON_MAIL - 1) = "担当者にメールを送信"

			' 予定表作成メニュー
			menuList(MENU_ID_DISP_CALENDAR - 1) = "予定表を起動"

			' 情報表示メニュー
			menuList(MENU_ID_DISP_DETAIL - 1) = "詳細を表示"

		End If

		Return menuList

	End Function

End Class
