' ホスト（ワープロ・表計算）と regasm の役だけを務める例。
'   Example.exe register [URL]  Office のスマートタグのキーを用意し、URL を設定して Recognizer.Register を呼ぶ
'   Example.exe unregister      Recognizer.Unregister を呼ぶ
'   Example.exe TEXT [VERB]     TEXT を認識してタグとメニューを表示し、VERB があれば最初のタグで実行する

' ホストのプロパティバック
Public Class PropertyBag : Implements ISmartTagProperties
	Public ReadOnly Values As New Dictionary(Of String, String)

	Public Function Read(ByVal Key As String) As String Implements ISmartTagProperties.Read
		' A key that was never written throws KeyNotFoundException, because the Dictionary indexer
		' is read directly; Write replaces any earlier value for the same key.
		Return Values(Key)
	End Function

	Public Sub Write(ByVal Key As String, ByVal Value As String) Implements ISmartTagProperties.Write
		Values(Key) = Value
	End Sub
End Class

' ホストが Recognize に渡すサイト: 確定したタグを順にためる
Public Class RecognizerSite : Implements ISmartTagRecognizerSite
	Public ReadOnly Tags As New List(Of SmartTag)

	Public Function GetNewPropertyBag() As ISmartTagProperties Implements ISmartTagRecognizerSite.GetNewPropertyBag
		' Each call gives a new, empty bag, so properties written for one tag are not seen by
		' another.
		Return New PropertyBag()
	End Function

	Public Sub CommitSmartTag(ByVal strSmartTagType As String, ByVal Start As Integer, ByVal Length As Integer, ByVal Properties As ISmartTagProperties) Implements ISmartTagRecognizerSite.CommitSmartTag
		' Tags keep commit order, which Main relies on when it runs a verb on Tags(0).
		Tags.Add(New SmartTag With {.Name = strSmartTagType, .Start = Start, .Length = Length, .Properties = Properties})
	End Sub
End Class

Public Class SmartTag
	Public Name As String
	Public Start, Length As Integer
	Public Properties As ISmartTagProperties
End Class

Public Module Host

	Public Const SMART_TAG_KEY_PATH As String = "Software\Microsoft\Office\Common\Smart Tag"

	Public Sub Main(ByVal args() As String)
		If args.Length = 0 Then
			Console.WriteLine("usage: Example.exe register [URL] | unregister | TEXT [VERB]")
		ElseIf args(0) = "register" Then
			' ホストのインストールが作るキー
			Dim smartTagKeys As RegistryKey = Registry.CurrentUser.CreateSubKey(SMART_TAG_KEY_PATH)
			' Recognizer.Register needs the Actions and Recognizers subkeys to exist (the tests
			' expect a NullReferenceException without them), so they are created and closed before
			' it is called.
			smartTagKeys.CreateSubKey("Actions").Close()
			smartTagKeys.CreateSubKey("Recognizers").Close()
			smartTagKeys.Close()
			' セットアップが書く web サービスの URL
			If args.Length > 1 Then
				' Without a URL argument, the value under LocalMachine stays as an earlier
				' register wrote it.
				Dim regConfKey As RegistryKey = Registry.LocalMachine.CreateSubKey(Recognizer.REG_CONF_KEY_PATH)
				regConfKey.SetValue(Recognizer.REG_CONF_WEB_SERVICE_URL, args(1))
				regConfKey.Close()
			End If
			' regasm の役
			Recognizer.Register(String.Empty)
		ElseIf args(0) = "unregister" Then
			Recognizer.Unregister(String.Empty)
		Else
			Dim site As New RecognizerSite()
			' 1041 is the Japanese locale ID.
			Call New Recognizer().Recognize(args(0), IF_TYPE.IF_TYPE_PARA, 1041, site)
			For Each tag As SmartTag In site.Tags
				Console.WriteLine("{0} start={1} length={2} MakerID={3}", tag.Name, tag.Start, tag.Length, tag.Properties.Read(Recognizer.PROPERTY_KEY_MAKER_ID))
			Next

			Dim menu As New OwstkDemo.Action()
			Console.WriteLine(menu.SmartTagCaption(1, 1041))
			' Verb indexes run from 1 to VerbCount, and VerbID maps each index to the ID that
			' VerbCaptionFromID and InvokeVerb take.
			For verbIndex As Integer = 1 To menu.VerbCount(Recognizer.SMART_TAG_NAME)
				Dim verbId As Integer = menu.VerbID(Recognizer.SMART_TAG_NAME, verbIndex)
				Console.WriteLine("  {0}: {1}", verbId, menu.VerbCaptionFromID(verbId, "Example", 1041))
			Next

			' The verb runs only when some tag was committed, and then on the first tag's
			' properties; CInt throws if the second argument is not a number.
			If args.Length > 1 AndAlso site.Tags.Count > 0 Then
				menu.InvokeVerb(CInt(args(1)), "Example", Nothing, site.Tags(0).Properties, args(0), String.Empty)
			End If
		End If
	End Sub

End Module
