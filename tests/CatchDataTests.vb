' Each test feeds CatchData a small page in the shape its code reads.
Public Class CatchDataTests

    <Fact>
    Public Sub CheckTaobao_KnowsOnlyTheTwoTitles()
        ' Spaces around the title text are ignored, but only these two exact titles count; "淘宝网首页"
        ' is rejected.
        Assert.True(CatchData.CheckTaobao("<title> 淘宝网 </title>"))
        Assert.True(CatchData.CheckTaobao("<title>淘宝网 - 淘我喜欢！</title>"))
        Assert.False(CatchData.CheckTaobao("<title>淘宝网首页</title>"))
    End Sub

    <Fact>
    Public Sub ReadsShopProfile()
        ' Each line uses the label and markup around one value, because the readers return the
        ' text found between such keys.
        Dim page As String = "<html><title>首页-小店-淘宝网</title>
<span id=""J_rateTipsR""><img src=""http://pics.taobaocdn.com/newrank/S_Blue_3.gif""></span>
<li>卖家好评率：<strong>98.5%</strong></li>
<li><span>收藏人气：</span><a href=""#"" rel=""nofollow"">45414</a></li>
<li><span>创店时间：</span>2008-10-29</li>
<li><span>所在地区：</span>浙江湖州</li>
<li title=""首页""><a href=""http://shop1.taobao.com/"">首页</a></li>
<a class=""hCard fn"" href=""#"">卖家A</a> 购物保障"
        ' The level name is expected to come from the newrank image name inside J_rateTipsR.
        Assert.Equal("三钻", CatchData.CatchShopLevel(page))
        ' The value between <strong> and % is read as a Double.
        Assert.Equal(98.5, CatchData.CatchShopDp(page))
        Assert.Equal("旺铺", CatchData.CatchShopType(page))
        Assert.Equal("小店", CatchData.CatchShopTitle(page))
        Assert.Equal(45414L, CatchData.CatchShopCollection(page))
        Assert.Equal(New Date(2008, 10, 29), CatchData.CatchShopCreate(page))
        Assert.Equal("浙江湖州", CatchData.CatchShopArea(page))
        Assert.Equal("http://shop1.taobao.com/", CatchData.CatchShopUrl(page))
        Assert.Equal("卖家A", CatchData.CatchShopNick(page))
    End Sub

    <Fact>
    Public Sub ShopPage_MissingOrOtherValues()
        ' This page has no level image, positive rate, collection count or creation date, and it
        ' uses the 所在地 label instead of 所在地区.
        Dim page As String = "<title>小店-淘宝网</title> 淘宝商城 购物保障 <li><span>所在地：</span>上海</li>"
        Assert.Equal("未知", CatchData.CatchShopLevel(page))
        ' An image URL inside J_rateTipsR that the level reader does not recognise gives 未知.
        Assert.Equal("未知", CatchData.CatchShopLevel("<span id=""J_rateTipsR"">http://pics.taobaocdn.com/newrank/s_gold_9.gif"))
        Assert.Equal(0.0, CatchData.CatchShopDp(page))
        Assert.Equal(-1.0, CatchData.CatchShopDp("卖家好评率：<strong>98.%"))
        ' The three shop-type results across these tests come from three differently shaped pages.
        Assert.Equal("商城", CatchData.CatchShopType(page))
        Assert.Equal("普通店铺", CatchData.CatchShopType("<title>小店</title>"))
        Assert.Equal("小店", CatchData.CatchShopTitle(page))
        Assert.Equal(0L, CatchData.CatchShopCollection(page))
        ' 1990-01-01 is the date returned when no creation date is found, and the item start and
        ' end dates use the same fallback.
        Assert.Equal(#1/1/1990#, CatchData.CatchShopCreate(page))
        Assert.Equal("上海", CatchData.CatchShopArea(page))
    End Sub

    <Fact>
    Public Sub ShopNick_TriesThreeLayouts()
        ' Three layouts are tried: the shopkeeper list item, where surrounding spaces are trimmed;
        ' the 会员名 definition list; and "" when neither appears.
        Assert.Equal("卖家B", CatchData.CatchShopNick("<li class=""shopkeeper""><a href=""#"" target=""_blank""> 卖家B </a><a href=""#"">联系卖家</a></li>"))
        Assert.Equal("卖家C", CatchData.CatchShopNick("<dl><dt>会员名：</dt><dd><a href=""#"">卖家C</a></dd></dl>"))
        Assert.Equal("", CatchData.CatchShopNick("<title>小店</title>"))
    End Sub

    <Fact>
    Public Sub ReadsItemFigures()
        Dim page As String = "<li title=""品牌"">品牌:大众</li><li title=""货号"">货号: 12249506</li>
<li id=""J_stock"">库存<span class=""J_stock"">9999</span>件</li>
<span>收藏人气：</span>899&nbsp;次
<li><span>开始:</span>2009年07月22日 00点24分39秒</li>
<li><span>结束:</span>2009年07月29日 10点05分00秒</li>"
        Assert.Equal("大众", CatchData.CatchBrand(page))
        Assert.Equal("12249506", CatchData.CatchHuohao(page))
        Assert.Equal(9999, CatchData.CatchKcAmount(page))
        ' Stock is also read without the J_stock span, from spaced text between 库存 and 件.
        Assert.Equal(12, CatchData.CatchKcAmount("库存 12 件"))
        ' The count is read up to the &nbsp; that follows it, giving 899 and not "899&nbsp;次".
        Assert.Equal(899L, CatchData.CatchCollectionCount(page))
        Assert.Equal(New Date(2009, 7, 22, 0, 24, 39), CatchData.CatchStartDate(page))
        Assert.Equal(New Date(2009, 7, 29, 10, 5, 0), CatchData.CatchEndDate(page))
    End Sub

    <Fact>
    Public Sub ItemFigures_MissingValues()
        Dim page As String = "<li title=""品牌"">品牌:大众</li>"
        Assert.Equal(0, CatchData.CatchKcAmount(page))
        Assert.Equal(0L, CatchData.CatchCollectionCount(page))
        Assert.Equal(#1/1/1990#, CatchData.CatchStartDate(page))
        Assert.Equal(#1/1/1990#, CatchData.CatchEndDate(page))
        ' A date with no time part gets 01:01:01, not midnight.
        Assert.Equal(New Date(2009, 7, 22, 1, 1, 1), CatchData.ChangeDate("2009年07月22日"))
    End Sub

    <Fact>
    Public Sub FindsBuyerListAndViewCounter()
        Dim page As String = "<a href=""#"" id=""J_LinkViewAll"" data-addfastbuy=""true"" detail:params=""id=16682016741,starttime=20081029000000,zk_type=10,howlong=7,showBuyerList="" >
<script src='http://count.taobao.com/counter?id=14188757292&t=www&hide=0'></script>"
        ' The params value is cut at ",showBuyerList=", leaving only the parameters before it.
        Assert.Equal("id=16682016741,starttime=20081029000000,zk_type=10,howlong=7", CatchData.CatchTradeUrl(page))
        Assert.Equal("http://count.taobao.com/counter?id=14188757292&t=www&hide=0", CatchData.CatchViewUrl(page))
        Assert.Equal(5678L, CatchData.CatchViewCount("TCounter.set('5678');"))
    End Sub

    <Fact>
    Public Sub BuyerListAndCounter_OtherResults()
        Assert.Equal("", CatchData.CatchTradeUrl("<div id=""J_showBuyerList"">暂时还没有买家购买此宝贝！</div>"))
        Assert.Equal("", CatchData.CatchTradeUrl("<div id=""J_showBuyerList"">暂时还没有买家竞拍此宝贝！</div>"))
        ' J_listBuyerOnView is a second link id that the reader also accepts.
        Assert.Equal("id=2", CatchData.CatchTradeUrl("<a id=""J_listBuyerOnView"" detail:params=""id=2,showBuyerList="">"))
        Assert.Null(CatchData.CatchTradeUrl("<div id=""J_showBuyerList""></div>"))
        Assert.Equal("", CatchData.CatchViewUrl("<p>no counter</p>"))
        Assert.Equal(0L, CatchData.CatchViewCount("TCounter.set('n/a');"))
    End Sub

    <Fact>
    Public Sub ReadsTrades()
        ' The header row and the hover-help review row must not become trades; the second buyer
        ' has an unrecognised image and no 尺码 cell.
        Dim page As String = "<table class=""tb-list"">
<tr><th>买家</th><th>颜色分类</th><th>成交价（元）</th><th>数量</th><th>交易时间</th><th></th></tr>
<tr><td class=""buyer""><a href=""#"">张三</a><img src=""http://pics.taobaocdn.com/newrank/B_Red_2.gif""></td><td class=""size"">颜色分类:红</td><td class=""size"">尺码:37</td><td class=""price"">
 <span class=""num""> 39.00</span>
</td><td class=""num"">1</td><td class=""date"">2009-06-10 11:31</td></tr>
<tr class=""hover-help""><td class=""buyer"">好评</td><td colspan=""5"">不错</td></tr>
<tr><td class=""buyer"">李四 <img src=""x.gif""></td><td class=""size"">颜色分类:黑</td><td class=""price""><em class=""hot"">79.50</em></td><td class=""num"">2</td><td class=""date"">2009-06-11 08:00</td></tr>
</table>"
        ' Property names are matched against the "name:value" text in the size cells, and their
        ' order sets the order of each trade's propertys.
        Dim pros As New List(Of ItemProperty) From {New ItemProperty With {.name = "颜色分类"}, New ItemProperty With {.name = "尺码"}}
        Dim trades As List(Of TaoBaoTrade) = CatchData.CatchTrades(page, pros)

        Assert.Equal(2, trades.Count)
        Assert.Equal("张三", trades(0).buyernick)
        ' B_Red_2 is expected to map to 二心, while the unlisted x.gif gives 未知 for the second
        ' buyer.
        Assert.Equal("二心", trades(0).buyernickLevel)
        Assert.Equal({"红", "37"}, trades(0).propertys)
        ' The price is read both from a span with leading spaces and, in the second row, from an
        ' em.
        Assert.Equal(39.0, trades(0).price)
        Assert.Equal(1, trades(0).amount)
        Assert.Equal(New Date(2009, 6, 10, 11, 31, 0), trades(0).tradedate)
        Assert.Equal("李四", trades(1).buyernick)
        Assert.Equal("未知", trades(1).buyernickLevel)
        Assert.Equal({"黑", ""}, trades(1).propertys)
        Assert.Equal(79.5, trades(1).price)
        Assert.Equal(2, trades(1).amount)

        ' A "no buyer yet" page gives an empty list, but a page with no buyer-list marker gives
        ' Nothing.
        Assert.Empty(CatchData.CatchTrades("<div id=""J_showBuyerList"">暂时还没有买家购买此宝贝！</div><table></table>", pros))
        Assert.Null(CatchData.CatchTrades("<div>no list</div>", pros))
    End Sub

    <Fact>
    Public Sub ReadsSearchListings()
        ' The first listing tests tag stripping inside the title link, services made of several
        ' spans, and a 运费 shipping figure; the second has no services and a non-numeric price.
        Dim page As String = "<ul>
<li class=""list-item"" data-nick=""a"">
  <h3 class=""summary""><a title=""完美世界"" href=""http://item.taobao.com/item.htm?id=1"" target=""_blank"">完美<span class=""H"">世界</span></a></h3>
  <li class=""place"">山东菏泽<span>包邮</span></li>
  <li class=""legend2"">   <span>支持拍下减库存</span><span>特别促销</span></li>
  <li class=""price""><em>32.5</em><span class=""shipping"">运费：5</span></li>
</li>
<li class=""list-item with-status"" data-nick=""b"">
  <h3><a href=""http://item.taobao.com/item.htm?id=2"">二手书</a></h3>
  <li class=""place"">上海</li>
  <li class=""price""><em>面议</em></li>
</li></ul>"
        Dim items As List(Of TaoBaoItem) = CatchData.CatchItems(page)

        Assert.Equal(2, items.Count)
        Assert.Equal("http://item.taobao.com/item.htm?id=1", items(0).url)
        Assert.Equal("完美世界", items(0).title)
        Assert.Equal("山东菏泽", items(0).Place)
        ' The service spans are joined with commas, with no leading whitespace.
        Assert.Equal("支持拍下减库存,特别促销", items(0).Services)
        Assert.Equal(32.5, items(0).Price)
        Assert.Equal(5.0, items(0).shipping)
        Assert.Equal("二手书", items(1).title)
        Assert.Equal("上海", items(1).Place)
        Assert.Equal("", items(1).Services)
        Assert.Equal(0.0, items(1).Price)

        ' A listing link without href fails the whole search and gives Nothing, not a shorter
        ' list.
        Assert.Null(CatchData.CatchItems("<li class=""list-item""><h3><a>无链接</a></h3></li>"))
        ' A page whose only listing is marked with-status gives an empty list, even though the
        ' with-status listing in the page above is read.
        Assert.Empty(CatchData.CatchItems("<li class=""list-item with-status""><h3><a href=""#"">x</a></h3></li>"))
    End Sub
End Class
