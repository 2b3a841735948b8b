' スタンドイン: LorbeVo の Dealing web サービス (Dealing.asmx) の代わり。
' HttpListener で待ち受け、プロキシ (src/LorbeVo/Reference.vb) が送る SOAP 1.1 の要求
' (document/literal, wrapped) に、データファイルの製造元・店舗・商品・売上から計算して答える。
' 使い方: mono LorbeVo.exe プレフィックス [データファイル]
'   例: mono LorbeVo.exe http://localhost:8080/LorbeVo/   (データファイルの既定は exe の隣の Dealing.xml)

' データファイル (Dealing.xml) の中身
Public Class DealingData
	Public Makers() As Maker
	Public Shops() As Shop
	Public Products() As Product
	Public Proceeds() As Proceed
End Class

Module DealingService

	Const SERVICE_NAMESPACE As String = "http://lorbevo.com/webservices/dealing/"
	Const SOAP_NAMESPACE As String = "http://schemas.xmlsoap.org/soap/envelope/"

	Dim data As DealingData

	Sub Main(ByVal args() As String)
		Dim dataPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dealing.xml")
		If args.Length > 1 Then dataPath = args(1)
		Using reader As New StreamReader(dataPath)
			data = CType(New XmlSerializer(GetType(DealingData), SERVICE_NAMESPACE).Deserialize(reader), DealingData)
		End Using

		Dim listener As New HttpListener()
		listener.Prefixes.Add(args(0))
		listener.Start()
		Console.WriteLine("Dealing stand-in listening on " & args(0))

		Do
			Dim context As HttpListenerContext = listener.GetContext()
			Dim body As New MemoryStream()
			Dim writer As XmlWriter = XmlWriter.Create(body)
			writer.WriteStartElement("soap", "Envelope", SOAP_NAMESPACE)
			writer.WriteStartElement("soap", "Body", SOAP_NAMESPACE)
			Try
				Dim request As New XmlDocument()
				request.Load(context.Request.InputStream)
				Dim operation As XmlElement = CType(request.GetElementsByTagName("Body", SOAP_NAMESPACE)(0).FirstChild, XmlElement)
				Dim result As Object = Answer(operation)
				' 戻り値の型はプロキシの同名メソッドのもの
				Dim resultType As Type = GetType(Dealing).GetMethod(operation.LocalName).ReturnType
				writer.WriteStartElement(operation.LocalName & "Response", SERVICE_NAMESPACE)
				' 該当なし (Nothing) は結果の要素を省き、プロキシは Nothing を返す
				If result IsNot Nothing Then
					Dim serializer As New XmlSerializer(resultType, New XmlRootAttribute(operation.LocalName & "Result") With {.Namespace = SERVICE_NAMESPACE})
					serializer.Serialize(writer, result)
				End If
				writer.WriteEndElement()
			Catch ex As Exception
				' 失敗は SOAP フォールトで返し、プロキシに SoapException を上げさせる
				context.Response.StatusCode = 500
				writer.WriteStartElement("soap", "Fault", SOAP_NAMESPACE)
				writer.WriteElementString("faultcode", "soap:Server")
				writer.WriteElementString("faultstring", ex.Message)
				' detail があれば本体のフォールト (SoapException)、なければヘッダーのフォールトになる
				writer.WriteElementString("detail", String.Empty)
				writer.WriteEndElement()
			End Try
			writer.Close()
			context.Response.ContentType = "text/xml; charset=utf-8"
			body.WriteTo(context.Response.OutputStream)
			context.Response.Close()
		Loop
	End Sub

	' 操作ごとの答えをデータから計算する
	Function Answer(ByVal operation As XmlElement) As Object
		Select Case operation.LocalName
			Case "GetMakers"
				Return data.Makers
			Case "GetMaker"
				Dim intId As Integer = Parameter(Of Integer)(operation, "intId")
				Return Array.Find(data.Makers, Function(maker) maker.Id = intId)
			Case "GetShops"
				Return data.Shops
			Case "GetProduct"
				Dim strProductName As String = Parameter(Of String)(operation, "strProductName")
				Return Array.Find(data.Products, Function(product) product.Name = strProductName)
			Case "GetProceeds", "GetProceedsByCategory"
				Dim dtStart As Date = Parameter(Of Date)(operation, "dtStart")
				Dim dtEnd As Date = Parameter(Of Date)(operation, "dtEnd")
				Dim strCategory As String = Nothing
				If operation.LocalName = "GetProceedsByCategory" Then strCategory = Parameter(Of String)(operation, "strCategory")
				Return Array.FindAll(data.Proceeds, Function(proceed) proceed.AtDate >= dtStart AndAlso proceed.AtDate <= dtEnd AndAlso (strCategory Is Nothing OrElse proceed.Category = strCategory))
			Case "SetOrder"
				' 注文の合計: 品目ごとの商品の RetailPrice × Count の和
				Dim total As Decimal = 0
				For Each item As OrderItem In Parameter(Of OrderItem())(operation, "orderItems")
					Dim product As Product = Array.Find(data.Products, Function(candidate) candidate.Id = item.Id)
					If product Is Nothing Then Throw New ArgumentException("Unknown product Id: " & item.Id)
					total += product.RetailPrice * item.Count
				Next
				Return total
		End Select
		Throw New NotSupportedException("Unknown operation: " & operation.LocalName)
	End Function

	' 操作の要素から、名前の付いたパラメータを読む
	Function Parameter(Of T)(ByVal operation As XmlElement, ByVal name As String) As T
		Dim serializer As New XmlSerializer(GetType(T), New XmlRootAttribute(name) With {.Namespace = operation.NamespaceURI})
		Return CType(serializer.Deserialize(New XmlNodeReader(operation(name, operation.NamespaceURI))), T)
	End Function

End Module
