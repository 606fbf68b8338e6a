' Reads a page saved to a file (UTF-8) and prints what CatchData reads from it.
Module Program
    Sub Main(ByVal args As String())
        ' The first argument must be one of the five mode names, and the second is the saved page;
        ' any later arguments are read only in trades mode, as property names.
        If args.Length < 2 OrElse Array.IndexOf({"shop", "item", "counter", "trades", "search"}, args(0)) < 0 Then
            Console.WriteLine("usage: dotnet run --project example -- shop|item|counter|trades|search PAGE_FILE [PROPERTY_NAME ...]")
            Return
        End If
        ' The whole file is read as one UTF-8 string because every CatchData reader takes the full
        ' page text.
        Dim page As String = IO.File.ReadAllText(args(1), Text.Encoding.UTF8)

        Select Case args(0)
            Case "shop"
                Console.WriteLine("taobao page: " & CatchData.CheckTaobao(page))
                Console.WriteLine("level: " & CatchData.CatchShopLevel(page))
                Console.WriteLine("positive rate: " & CatchData.CatchShopDp(page))
                Console.WriteLine("shop type: " & CatchData.CatchShopType(page))
                Console.WriteLine("title: " & CatchData.CatchShopTitle(page))
                Console.WriteLine("collection count: " & CatchData.CatchShopCollection(page))
                ' In the tests, a page with no creation date gives 1990-01-01, so that date prints
                ' here rather than an error.
                Console.WriteLine("created: " & CatchData.CatchShopCreate(page).ToString("yyyy-MM-dd"))
                Console.WriteLine("area: " & CatchData.CatchShopArea(page))
                Console.WriteLine("shop url: " & CatchData.CatchShopUrl(page))
                Console.WriteLine("nick: " & CatchData.CatchShopNick(page))
            Case "item"
                Console.WriteLine("brand: " & CatchData.CatchBrand(page))
                Console.WriteLine("货号: " & CatchData.CatchHuohao(page))
                Console.WriteLine("stock: " & CatchData.CatchKcAmount(page))
                Console.WriteLine("collection count: " & CatchData.CatchCollectionCount(page))
                Console.WriteLine("start: " & CatchData.CatchStartDate(page).ToString("yyyy-MM-dd HH:mm:ss"))
                Console.WriteLine("end: " & CatchData.CatchEndDate(page).ToString("yyyy-MM-dd HH:mm:ss"))
                ' There are three outcomes: Nothing when the page has no buyer-list marker, ""
                ' when the page says nobody has bought yet, and otherwise the parameter text from
                ' the buyer-list link.
                Dim params As String = CatchData.CatchTradeUrl(page)
                If params Is Nothing Then
                    Console.WriteLine("buyer list: not found")
                ElseIf params = "" Then
                    Console.WriteLine("buyer list: none yet")
                Else
                    Console.WriteLine("buyer list params: " & params)
                End If
                ' The counter mode expects the response of this URL, saved as its own file, not
                ' the item page.
                Console.WriteLine("view counter url: " & CatchData.CatchViewUrl(page))
            Case "counter"
                ' In the tests, a non-numeric value inside TCounter.set gives 0.
                Console.WriteLine("view count: " & CatchData.CatchViewCount(page))
            Case "trades"
                Dim pros As New List(Of ItemProperty)
                ' Names are kept in argument order starting at args(2), for example "trades
                ' page.html 颜色分类 尺码".
                For i As Integer = 2 To args.Length - 1
                    pros.Add(New ItemProperty With {.name = args(i)})
                Next
                Dim trades As List(Of TaoBaoTrade) = CatchData.CatchTrades(page, pros)
                ' Nothing means the page has no buyer list, while an empty list means the list
                ' exists but has no rows; the two are reported differently.
                If trades Is Nothing Then
                    Console.WriteLine("no buyer list found")
                    Return
                End If
                If trades.Count = 0 Then Console.WriteLine("no trades yet")
                For Each trade As TaoBaoTrade In trades
                    Console.WriteLine("trade:")
                    For i As Integer = 0 To pros.Count - 1
                        ' Index i relies on propertys having one entry per requested name, in the
                        ' same order as pros.
                        Console.WriteLine("  " & pros(i).name & ": " & trade.propertys(i))
                    Next
                    Console.WriteLine("  price: " & trade.price)
                    Console.WriteLine("  amount: " & trade.amount)
                    Console.WriteLine("  date: " & trade.tradedate.ToString("yyyy-MM-dd HH:mm"))
                    Console.WriteLine("  buyer: " & trade.buyernick)
                    Console.WriteLine("  level: " & trade.buyernickLevel)
                Next
            Case "search"
                ' In the tests, a listing whose link has no href makes the whole result Nothing
                ' rather than skipping that listing.
                Dim items As List(Of TaoBaoItem) = CatchData.CatchItems(page)
                If items Is Nothing Then
                    Console.WriteLine("the page could not be read")
                    Return
                End If
                For Each item As TaoBaoItem In items
                    Console.WriteLine("listing:")
                    Console.WriteLine("  url: " & item.url)
                    Console.WriteLine("  title: " & item.title)
                    Console.WriteLine("  place: " & item.Place)
                    Console.WriteLine("  services: " & item.Services)
                    Console.WriteLine("  price: " & item.Price)
                    Console.WriteLine("  shipping: " & item.shipping)
                Next
        End Select
    End Sub
End Module
