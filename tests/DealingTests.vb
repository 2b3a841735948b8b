' Dealing のスタンドインを空きポートで起動し、例でその URL を登録する（テストの前に一度）
Public Class DealingStandIn : Implements IDisposable
	Public ReadOnly Url As String
	Private ReadOnly service As Process

	Public Sub New()
		' Port 0 lets the system pick a free port; the listener is stopped straight away so that
		' LorbeVo.exe can bind the same port.
		Dim freePort As New TcpListener(IPAddress.Loopback, 0)
		freePort.Start()
		Dim prefix As String = "http://localhost:" & CType(freePort.LocalEndpoint, IPEndPoint).Port & "/LorbeVo/"
		freePort.Stop()
		Url = prefix & "Dealing.asmx"
		service = Start("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LorbeVo.exe"), prefix)
		service.StandardOutput.ReadLine()
		Run("register", Url)
	End Sub

	' 例を別プロセスで（stubs/ を PATH に置いて）走らせ、その出力を返す
	Public Shared Function Run(ParamArray args() As String) As String
		Dim example As Process = StartExample(args)
		' All output is read before WaitForExit, so a full redirected pipe cannot leave the child
		' blocked while this waits.
		Run = example.StandardOutput.ReadToEnd()
		example.WaitForExit()
	End Function

	Public Shared Function StartExample(ParamArray args() As String) As Process
		Return Start("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Example.exe"), args)
	End Function

	Public Shared Function Start(ByVal program As String, ByVal first As String, ParamArray args() As String) As Process
		' Each argument is wrapped in double quotes so that one with spaces stays whole;
		' Start("mono", "a.exe", "x y") gives the argument line "a.exe" "x y".
		Dim info As New ProcessStartInfo(program, """" & String.Join(""" """, {first}.Concat(args)) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
		' The stubs folder goes first on PATH, with the Unix ':' separator, so programs found
		' there win over any others of the same name.
		info.EnvironmentVariables("PATH") = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs")) & ":" & info.EnvironmentVariables("PATH")
		Return Process.Start(info)
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		service.Kill()
	End Sub
End Class

''' <summary>
''' xUnit creates one DealingStandIn for every class in the Dealing collection and disposes it,
''' killing the service, after their last test.
''' </summary>
<CollectionDefinition("Dealing")>
Public Class DealingCollection : Implements ICollectionFixture(Of DealingStandIn)
End Class

' プロキシの各呼び出しに、スタンドインがデータファイルから答える
<Collection("Dealing")>
Public Class DealingTests
	Private ReadOnly dealing As Dealing

	Public Sub New(ByVal standIn As DealingStandIn)
		dealing = New Dealing() With {.Url = standIn.Url}
	End Sub

	<Fact> Public Sub GetMakersReturnsAllMakers()
		Assert.Equal({"Acme", "北海乳業", "Initech"}, dealing.GetMakers().Select(Function(maker) maker.Name))
	End Sub

	<Fact> Public Sub GetMakerReturnsTheMakerOfThatIdOrNothing()
		Assert.Equal("sato@hokkai.example", dealing.GetMaker(2).MailAddress)
		Assert.Null(dealing.GetMaker(99))
	End Sub

	<Fact> Public Sub GetShopsReturnsAllShops()
		Assert.Equal({"中央店", "駅前店"}, dealing.GetShops().Select(Function(shop) shop.Name))
	End Sub

	<Fact> Public Sub GetProductReturnsTheProductOfThatName()
		Dim product As Product = dealing.GetProduct("クラッカー")
		Assert.Equal(120.5D, product.RetailPrice)
		Assert.Equal("Acme", product.MakerName)
	End Sub

	<Fact> Public Sub GetProceedsThroughBeginEndIncludesBothEnds()
		Dim pending As IAsyncResult = dealing.BeginGetProceeds(#1/10/2026#, #1/31/2026#, Nothing, Nothing)
		Assert.Equal({19800D, 6025D}, dealing.EndGetProceeds(pending).Select(Function(proceed) proceed.Sales))
	End Sub

	<Fact> Public Sub GetProceedsByCategoryKeepsThatCategoryOnly()
		Dim proceeds() As Proceed = dealing.GetProceedsByCategory(#1/1/2026#, #2/28/2026#, "乳製品")
		Assert.Equal({#1/10/2026#, #2/15/2026#}, proceeds.Select(Function(proceed) proceed.AtDate))
	End Sub

	<Fact> Public Sub SetOrderTotalsRetailPriceTimesCountAndFaultsOnUnknownProduct()
		Dim items() As OrderItem = {New OrderItem With {.Id = 1, .Count = 2}, New OrderItem With {.Id = 2, .Count = 3}}
		Assert.Equal(757.5D, dealing.SetOrder(1, "高橋 次郎", items, #3/1/2026#))
		Dim unknown() As OrderItem = {New OrderItem With {.Id = 99, .Count = 1}}
		Assert.Throws(Of SoapException)(Function() dealing.SetOrder(1, "高橋 次郎", unknown, #3/1/2026#))
		Assert.Equal("Acme", dealing.GetMaker(1).Name)
	End Sub
End Class
