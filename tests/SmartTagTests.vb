' 各ジョブを、例 (example/) がホストと regasm の役で組むとおりに試す
<Collection("Dealing")>
Public Class SmartTagTests
	''' <summary>
	''' Register writes Type and Assembly values under these GUID-named subkeys of Actions and
	''' Recognizers; the tests read them back and expect Unregister to remove them.
	''' </summary>
	Const ACTION_KEY_PATH As String = Host.SMART_TAG_KEY_PATH & "\Actions\{E0B2376A-CC1D-4c50-9B8D-22015D0B2977}"
	Const RECOGNIZER_KEY_PATH As String = Host.SMART_TAG_KEY_PATH & "\Recognizers\{9E366C28-D455-4a71-BC54-93AA821FD925}"

	Private ReadOnly standIn As DealingStandIn

	Public Sub New(ByVal standIn As DealingStandIn)
		Me.standIn = standIn
	End Sub

	' regasm の役を新しい AppDomain で: 別プロセスと同じく fReg とレジストリの控えを別に持ち、アンロードで書き出す
	Private Shared Function InNewDomain(ByVal job As CrossAppDomainDelegate) As Object
		' The new domain takes this domain's setup information, so it loads the same assemblies
		' from the same base directory.
		Dim domain As AppDomain = AppDomain.CreateDomain("regasm", Nothing, AppDomain.CurrentDomain.SetupInformation)
		domain.DoCallBack(job)
		' A CrossAppDomainDelegate returns nothing, so the job leaves its result as domain data,
		' which must be read before Unload.
		InNewDomain = domain.GetData("result")
		AppDomain.Unload(domain)
	End Function

	<Fact> Public Sub RegisterFailsWithoutOfficeKeysThenWritesBothKeys()
		Dim assemblyName As String = GetType(Recognizer).Assembly.FullName
		' Expected order: the exception type from Register without the Office keys, then the
		' Action's Type and Assembly, then the Recognizer's Type and Assembly.
		Assert.Equal({"NullReferenceException", "OwstkDemo.Action", assemblyName, "OwstkDemo.Recognizer", assemblyName}, InNewDomain(AddressOf RegisterTwice))
	End Sub

	Private Shared Sub RegisterTwice()
		' False makes a missing key no error, so Register always starts without the Office keys,
		' however earlier tests left them.
		Registry.CurrentUser.DeleteSubKeyTree(Host.SMART_TAG_KEY_PATH, False)
		Dim failure As String = Nothing
		Try
			Recognizer.Register(String.Empty)
		Catch ex As Exception
			failure = ex.GetType().Name
		End Try
		Host.Main({"register"})
		Dim actionKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ACTION_KEY_PATH)
		Dim recognizerKey As RegistryKey = Registry.CurrentUser.OpenSubKey(RECOGNIZER_KEY_PATH)
		AppDomain.CurrentDomain.SetData("result", New Object() {failure, actionKey.GetValue("Type"), actionKey.GetValue("Assembly"), recognizerKey.GetValue("Type"), recognizerKey.GetValue("Assembly")})
	End Sub

	<Fact> Public Sub UnregisterRemovesBothKeysAndTheServiceUrl()
		' All three keys exist before, from the fixture's register, and none exist after.
		Assert.Equal({True, True, True, False, False, False}, InNewDomain(AddressOf Unregister))
		' Registering again restores the keys and the URL for tests in the collection that run
		' later.
		DealingStandIn.Run("register", standIn.Url)
	End Sub

	Private Shared Sub Unregister()
		Dim present As Func(Of Boolean()) = Function() {
			Registry.CurrentUser.OpenSubKey(ACTION_KEY_PATH) IsNot Nothing,
			Registry.CurrentUser.OpenSubKey(RECOGNIZER_KEY_PATH) IsNot Nothing,
			Registry.LocalMachine.OpenSubKey(Recognizer.REG_CONF_KEY_ROOT_PATH) IsNot Nothing}
		Dim before() As Boolean = present()
		Host.Main({"unregister"})
		AppDomain.CurrentDomain.SetData("result", before.Concat(present()).ToArray())
	End Sub

	<Fact> Public Sub RecognizeTagsEachOccurrenceOfEachNameIgnoringCase()
		Dim text As String = "acme と北海乳業、ACME"
		Dim site As New RecognizerSite()
		Call New Recognizer().Recognize(text, IF_TYPE.IF_TYPE_PARA, 1041, site)
		' Start is 1-based: acme sits at index 0 of the text and gives Start 1, 北海乳業 at index 6
		' gives 7 with maker 2, and ACME at 11 gives 12; sorting by Start keeps the check
		' independent of commit order.
		Assert.Equal({"1 4 1", "7 4 2", "12 4 1"}, site.Tags.OrderBy(Function(tag) tag.Start).Select(Function(tag) tag.Start & " " & tag.Length & " " & tag.Properties.Read(Recognizer.PROPERTY_KEY_MAKER_ID)))
		For Each tag As SmartTag In site.Tags
			Assert.Equal(Recognizer.SMART_TAG_NAME, tag.Name)
			Assert.Equal({"IF_TYPE_PARA", text, "1041"}, {tag.Properties.Read("DataType"), tag.Properties.Read("Text"), tag.Properties.Read("LocaleID")})
		Next
	End Sub

	<Fact> Public Sub ActionOffersFourVerbsForTheMakerTag()
		Dim menu As New OwstkDemo.Action()
		Assert.Equal(Recognizer.SMART_TAG_NAME, menu.SmartTagName(1))
		Assert.Equal("製造元情報", menu.SmartTagCaption(1, 1041))
		Dim verbIds = Enumerable.Range(1, menu.VerbCount(Recognizer.SMART_TAG_NAME)).Select(Function(index) menu.VerbID(Recognizer.SMART_TAG_NAME, index)).ToArray()
		Assert.Equal({1, 2, 3, 4}, verbIds)
		Assert.Equal({"ホームページを表示", "担当者にメールを送信", "予定表を起動", "詳細を表示"}, verbIds.Select(Function(id) menu.VerbCaptionFromID(id, "Test", 1041)))
		' Past the four verbs, the caption lookup throws instead of returning Nothing.
		Assert.Throws(Of IndexOutOfRangeException)(Function() menu.VerbCaptionFromID(5, "Test", 1041))
	End Sub

	<Fact> Public Sub Verb1OpensOnlyAnHttpHomepage()
		Assert.Contains("IExplore.exe: http://www.acme.example/", DealingStandIn.Run("Acme", "1"))
		Assert.DoesNotContain("IExplore.exe", DealingStandIn.Run("Initech", "1"))
	End Sub

	<Fact> Public Sub Verb2DisplaysAMailToTheContact()
		Assert.Contains("Outlook MailItem To: sato@hokkai.example", DealingStandIn.Run("北海乳業", "2"))
	End Sub

	<Fact> Public Sub Verb3DisplaysAHighImportanceAppointmentNow()
		Dim output As String = DealingStandIn.Run("Acme", "3")
		' Only the date part is checked, because Display writes Start with the "s" format,
		' yyyy-MM-ddTHH:mm:ss.
		Assert.Contains("Start: " & Date.Now.ToString("yyyy-MM-dd"), output)
		Assert.Contains("Importance: olImportanceHigh Subject: Acmeとの打ち合わせ", output)
	End Sub

	<Fact> Public Sub Verb4ShowsTheDetailsInAMessageBox()
		Dim example As Process = DealingStandIn.StartExample("Acme", "4")
		' 箱が出るのを待ち、その題を読んで Return で閉じる
		Dim xdotool As Process = DealingStandIn.Start("xdotool", "search", "--sync", "--onlyvisible", "--name", ".", "getwindowname", "%1", "key", "Return")
		Assert.Equal("製造元情報", xdotool.StandardOutput.ReadLine())
		' WaitForExit gives False if the example is still running after 30 seconds, which fails
		' the test.
		Assert.True(example.WaitForExit(30000))
	End Sub
End Class
