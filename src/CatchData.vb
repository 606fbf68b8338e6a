Imports System.Text.RegularExpressions
Imports TaoBaoCommonItem
Public Class CatchData
    ''' <summary>
    ''' 检测是否为淘宝页面
    ''' </summary>
    Public Shared Function CheckTaobao(ByVal strContent As String) As Boolean
        ' Only these two exact titles count as the marketplace's own page. Any other title,
        ' including an empty one, returns False.
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "<title>", "</title>").Trim

        If tmp = "淘宝网" Or tmp = "淘宝网 - 淘我喜欢！" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function CatchShopLevel(ByVal strContent As String) As String
        ' Reads the shop badge image name (s_ prefix). ToLower makes the mapping below
        ' case-insensitive.
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "<span id=""J_rateTipsR""", "http://pics.taobaocdn.com/newrank/", ".gif").Trim.ToLower

        ' Both a missing badge and an unrecognised name give 未知.
        If tmp = "" Then Return "未知"

        Select Case tmp
            Case "s_red_1"
                tmp = "一心"
            Case "s_red_2"
                tmp = "二心"
            Case "s_red_3"
                tmp = "三心"
            Case "s_red_4"
                tmp = "四心"
            Case "s_red_5"
                tmp = "五心"
            Case "s_blue_1"
                tmp = "一钻"
            Case "s_blue_2"
                tmp = "二钻"
            Case "s_blue_3"
                tmp = "三钻"
            Case "s_blue_4"
                tmp = "四钻"
            Case "s_blue_5"
                tmp = "五钻"
            Case "s_cap_1"
                tmp = "一皇冠"
            Case "s_cap_2"
                tmp = "二皇冠"
            Case "s_cap_3"
                tmp = "三皇冠"
            Case "s_cap_4"
                tmp = "四皇冠"
            Case "s_cap_5"
                tmp = "五皇冠"
            Case "s_crown_1"
                tmp = "一金冠"
            Case "s_crown_2"
                tmp = "二金冠"
            Case "s_crown_3"
                tmp = "三金冠"
            Case "s_crown_4"
                tmp = "四金冠"
            Case "s_crown_5"
                tmp = "五金冠"
            Case Else
                tmp = "未知"
        End Select
        Return tmp
    End Function

    Public Shared Function CatchShopDp(ByVal strContent As String) As Double
        '<em  class="goodcolor-1">0.1</em></a>%
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "卖家好评率：", "<strong>", "%").Trim
        Dim re As Regex
        ' A missing rating gives 0. Text that is not a plain decimal (optional minus, digits,
        ' optional fraction, so "98.5" passes and "98." fails) gives -1, so callers can tell the
        ' two cases apart.
        If tmp.Length = 0 Then Return 0
        re = New Regex("^(-?\d+)(\.\d+)?$")
        If Not re.IsMatch(tmp) Then Return -1

        Return CDbl(tmp)

    End Function

    Public Shared Function CatchShopType(ByVal strContent As String) As String
        Dim tmp As String = ""

        ' The mall check comes first, so a page containing both markers is reported as 商城.
        If strContent.IndexOf("淘宝商城") > 0 Then
            tmp = "商城"
        ElseIf strContent.IndexOf("购物保障") > 0 Then
            tmp = "旺铺"
        Else
            tmp = "普通店铺"
        End If

        Return tmp
    End Function

    Public Shared Function CatchShopTitle(ByVal strContent As String) As String

        Dim tmp As String = ContentAnalyse.ReadString(strContent, "<title>", "</title>").Trim

        ' Takes the text before the first "-". For a title like "首页-X-…", the segment after "首页"
        ' is returned instead.
        Dim shoptitle As String = ContentAnalyse.ReadString(tmp, "", "-").Trim
        If shoptitle = "首页" Then
            tmp = ContentAnalyse.ReadString(tmp, "-", "-")
            Return tmp.Trim
        End If

        Return shoptitle
    End Function

    Public Shared Function CatchShopCollection(ByVal strContent As String) As Long
        '<span class="J_RankInfo">收藏人气：<a href="..." rel="nofollow">45414</a></li>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "收藏人气：", "</span>", "</li>").Trim
        tmp = ContentAnalyse.ReadString(tmp, ">", "</a>").Trim
        ' CLng throws if the text between the tags is not a plain number.
        If tmp.Length > 0 Then Return CLng(tmp)
        Return 0
    End Function

    Public Shared Function CatchShopCreate(ByVal strContent As String) As Date
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "创店时间：", "</span>", "</li>").Trim
        ' CDate uses the current culture's date parsing and throws on unparseable text.
        If tmp.Length > 0 Then Return CDate(tmp)
        ' 1990-01-01 serves as the "not found" date here and in CatchStartDate and CatchEndDate.
        Return #1/1/1990#
    End Function


    Public Shared Function CatchShopArea(ByVal strContent As String) As String
        '所在地区：<span>浙江湖州</span></li>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "所在地区：", "</span>", "</li>").Trim
        ' Falls back to the shorter "所在地：" label used by other page layouts.
        If tmp.Length = 0 Then
            tmp = ContentAnalyse.ReadString(strContent, "所在地：", "</span>", "</li>").Trim
        End If

        Return tmp
    End Function

    Public Shared Function CatchShopUrl(ByVal strContent As String) As String
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "title=""首页"">", "<a href=""", """").Trim
        Return tmp
    End Function

    Public Shared Function CatchShopNick(ByVal strContent As String) As String
        '<a class="hCard fn" href="..." target="_blank">...</a>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "class=""hCard fn""", ">", "</a>")
        ' Three layouts are tried in order: the hCard link, then the first link in the shopkeeper
        ' item, then the link in the member-name field.
        If tmp.Length = 0 Then
            '<li class="shopkeeper">
            '<a href="..." target="_blank">...</a>
            '<a target="_blank" href="...">联系卖家</a>
            '</li>
            tmp = ContentAnalyse.ReadString(strContent, "<li class=""shopkeeper"">", "</li>")
            If tmp.Length > 0 Then
                tmp = ContentAnalyse.ReadString(tmp, "<a", ">", "</a>")
            Else
                tmp = ContentAnalyse.ReadString(strContent, "<dt>会员名：</dt>", "<dd>", "</dd>")
                If tmp.Length > 0 Then
                    tmp = ContentAnalyse.ReadString(tmp, "<a", ">", "</a>")
                End If
            End If
        End If

        Return tmp.Trim
    End Function

    ''' <summary>
    ''' Three-state result. It returns the params text between detail:params=" and ",showBuyerList"
    ''' (for example "id=...,starttime=...,zk_type=10,howlong=7"). It returns "" when the page
    ''' states there are no buyers or no bidders. It returns Nothing when neither form is found.
    ''' </summary>
    Public Shared Function CatchTradeUrl(ByVal strContent As String) As String
        'id="J_LinkViewAll" data-addfastbuy="true" detail:params="id=16682016741,starttime=20081029000000,zk_type=10,howlong=7,showBuyerList="
        '<a href="#" id="J_LinkViewAll" data-addfastbuy="true" detail:params="id=14328290641,starttime=20081015000000,zk_type=10,howlong=7,showBuyerList=" >
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "id=""J_LinkViewAll""", "detail:params=""", ",showBuyerList")

        If tmp.Length = 0 Then
            '<div id="J_showBuyerList">
            '暂时还没有买家购买此宝贝！</div>
            tmp = ContentAnalyse.ReadString(strContent, "<div id=""J_showBuyerList"">", "</div>")
            If tmp.IndexOf("暂时还没有买家购买此宝贝") < 0 Then
                If tmp.IndexOf("暂时还没有买家竞拍此宝贝") < 0 Then
                    tmp = Nothing
                Else
                    tmp = ""
                End If
            Else
                tmp = ""
            End If
        End If


        ' The J_listBuyerOnView link is tried only when the J_LinkViewAll link is absent and the
        ' buyer list has no "none yet" text.
        If tmp Is Nothing Then
            tmp = ContentAnalyse.ReadString(strContent, "id=""J_listBuyerOnView""", "detail:params=""", ",showBuyerList")
            If tmp.Length = 0 Then
                tmp = Nothing
            End If
        End If

        Return tmp


    End Function

    Public Shared Function CatchViewUrl(ByVal strContent As String) As String
        '<script src='http://count.taobao.com/counter?id=14188757292&t=www&hide=0&v=3&of=2'></script>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "http://count.taobao.com/counter?", "'")
        ' The search key is consumed by ReadString, so the counter prefix is added back to form a
        ' full URL. An empty string means no counter script was found.
        If tmp.Length > 0 Then
            tmp = "http://count.taobao.com/counter?" & tmp
            Return tmp
        Else
            Return ""
        End If


    End Function

    Public Shared Function CatchViewCount(ByVal strContent As String) As Long
        ''<script src='http://count.taobao.com/counter?id=14188757292&t=www&hide=0&v=3&of=2'></script>

        Dim tmp As String = ContentAnalyse.ReadString(strContent, "'", "'").Trim

        If IsNumeric(tmp) Then
            Return CLng(tmp)
        End If

        Return 0
    End Function
    Public Shared Function CatchCollectionCount(ByVal strContent As String) As Long
        ' 已被收藏<span class="rate">899次</span></p>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "收藏人气：", "</span>", "&nbsp;").Trim
        ' The IsNumeric guard makes missing or non-numeric text give 0 instead of throwing.
        If IsNumeric(tmp) Then
            Return CLng(tmp)
        End If

        Return 0
    End Function
    Public Shared Function CatchKcAmount(ByVal strContent As String) As Integer
        '<li id="J_stock">库存<span class="J_stock">9999</span>件</li>

        Dim tmp As String = ContentAnalyse.ReadString(strContent, "库存", "件").Trim
        ' Handles both the plain "库存9999件" form and the form with the number wrapped in a span.
        If tmp.IndexOf(">") >= 0 Then
            tmp = ContentAnalyse.ReadString(tmp, ">", "<").Trim
        End If

        If IsNumeric(tmp) Then
            Return CInt(tmp)
        End If

        Return 0
    End Function

    Public Shared Function CatchBrand(ByVal strContent As String) As String
        ' <li title="品牌">品牌:&nbsp;没有品牌</li>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "<li title=""品牌"">", "品牌:", "</li>").Trim
        Return tmp
    End Function

    Public Shared Function CatchHuohao(ByVal strContent As String) As String
        ' <li title="货号">货号:&nbsp;12249506</li>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "<li title=""货号"">", "货号:", "</li>").Trim
        Return tmp
    End Function

    
    ''' <summary>
    ''' 捕获交易物品
    ''' </summary>
    ''' <remarks>已被修改 2009-9-11</remarks>
    Public Shared Function CatchTrades(ByVal strContent As String, ByVal pros As List(Of ItemProperty)) As List(Of TaoBaoTrade)
        '<thead>
        '	<tr>
        '		<th class="buyer">买家</th>
        '		<th class="size">颜色分类:青山黛水</th>
        '		<th class="price">成交价（元）</th>
        '		<th class="num">数量</th>
        '		<th class="date">交易时间</th>
        '	</tr>
        '</thead>
        '<tbody>
        '	<tr>
        '		<td class="buyer"></td>
        '		<td class="size"></td>
        '		<td class="price"><span class="num">50.00</span></td>
        '		<td class="num">1</td>
        '		<td class="date">2010-01-16 15:03</td>
        '	</tr>
        '</tbody>
        '</table>
        '--------------------------------------------------------------
        '<thread>
        '		<tr>
        '				<th class="buyer">买家</th>
        '				<th class="size">颜色分类:棕色（中筒）</th>	<!-- 判断是否有颜色分类属性集 -->
        '				<th class="size">尺码:37</th>
        '				<th class="price">成交价（元）</th>
        '				<th class="num">数量</th>
        '				<th class="date">交易时间</th>
        '		</tr>
        '	</thead>
        '		<tbody>
        '		<tr>
        '				<td class="buyer">*梦露</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>	<!-- 此处取颜色分类属性集 -->
        '				<td class="size">尺码:37</td>							<!-- 此处取属性集 -->
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*姐凯</td>
        '				<td class="size">颜色分类:深棕色（低跟）</td>
        '				<td class="size">尺码:41</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*儿</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*j1</td>
        '				<td class="size">颜色分类:卡其色（高跟）</td>
        '				<td class="size">尺码:38</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*d</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:37</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*笑</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:53</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*1</td>
        '				<td class="size">颜色分类:深棕色（低跟）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 12:12</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*凯1</td>
        '				<td class="size">颜色分类:卡其色（高跟）</td>
        '				<td class="size">尺码:38</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 13:36</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*楚</td>
        '				<td class="size">颜色分类:卡其色（中筒）</td>
        '				<td class="size">尺码:40</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 13:36</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*bin</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:40</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 14:03</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*天</td>
        '				<td class="size">颜色分类:黑色（中筒）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 79.00</span>
        '				</td>
        '				<td class="num">2</td>
        '				<td class="date">2009-06-10 14:41</td>
        '		</tr>
        '		<tr class="hover-help" date-show="false">
        '				<td class="buyer">好评</td>
        '				<td colspan="5" class="rate-content">厂家直销，三天发货，特别实惠，短靴微刮些也不怕，好像是羊皮的，款式跟图片一样，真实，效果不错，给店家加分了！</td>
        '		</tr>
        '		</tbody>
        '			</table>
        '</div>
        '<!-- 用来和前端判断有没有购买记录 -->
        '<input type="hidden" value="t" id="hasTrade">

        Dim result As New List(Of TaoBaoTrade)

        ' Three outcomes: an empty list when the page says nobody has bought the item, Nothing
        ' when no table or no rows are found, and otherwise the parsed rows.
        If strContent.IndexOf("暂时还没有买家购买此宝贝") >= 0 Then
            Return result
        End If
        Dim trade As TaoBaoTrade = Nothing
        strContent = ContentAnalyse.ReadString(strContent, "<table", ">", "</table>")

        If strContent.Length = 0 Then '未捕获购买列表,返回空
            Return Nothing
        End If

        Dim reads As List(Of String) = ContentAnalyse.ReadStrings(strContent, "<tr", ">", "</tr>")
        If reads.Count = 0 Then Return Nothing

        ' Starts at 1 to skip the header row. Rows that CatchTrade rejects are left out silently.
        For i As Integer = 1 To reads.Count - 1
            trade = CatchTrade(reads(i), pros)
            If Not trade Is Nothing Then
                result.Add(trade)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' 捕获单一购物交易
    ''' </summary>
    Public Shared Function CatchTrade(ByVal strContent As String, ByVal pros As List(Of ItemProperty)) As TaoBaoTrade
        '<thead>
        '	<tr>
        '		<th class="buyer">买家</th>
        '		<th class="size">颜色分类:青山黛水</th>
        '		<th class="price">成交价（元）</th>
        '		<th class="num">数量</th>
        '		<th class="date">交易时间</th>
        '	</tr>
        '</thead>
        '<tbody>
        '	<tr>
        '		<td class="buyer"></td>
        '		<td class="size"></td>
        '		<td class="price"><span class="num">50.00</span></td>
        '		<td class="num">1</td>
        '		<td class="date">2010-01-16 15:03</td>
        '	</tr>
        '</tbody>
        '</table>
        '--------------------------------------------------------------
        '<thread>
        '		<tr>
        '				<th class="buyer">买家</th>
        '				<th class="size">颜色分类:棕色（中筒）</th>	<!-- 判断是否有颜色分类属性集 -->
        '				<th class="size">尺码:37</th>
        '				<th class="price">成交价（元）</th>
        '				<th class="num">数量</th>
        '				<th class="date">交易时间</th>
        '		</tr>
        '	</thead>
        '		<tbody>
        '		<tr>
        '				<td class="buyer">*梦露</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>	<!-- 此处取颜色分类属性集 -->
        '				<td class="size">尺码:37</td>							<!-- 此处取属性集 -->
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*姐凯</td>
        '				<td class="size">颜色分类:深棕色（低跟）</td>
        '				<td class="size">尺码:41</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*儿</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*j1</td>
        '				<td class="size">颜色分类:卡其色（高跟）</td>
        '				<td class="size">尺码:38</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*d</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:37</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:31</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*笑</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 11:53</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*1</td>
        '				<td class="size">颜色分类:深棕色（低跟）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 12:12</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*凯1</td>
        '				<td class="size">颜色分类:卡其色（高跟）</td>
        '				<td class="size">尺码:38</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 13:36</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*楚</td>
        '				<td class="size">颜色分类:卡其色（中筒）</td>
        '				<td class="size">尺码:40</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 13:36</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*bin</td>
        '				<td class="size">颜色分类:棕色（中筒）</td>
        '				<td class="size">尺码:40</td>
        '				<td class="price">
        '					 <span class="num"> 39.00</span>
        '				</td>
        '				<td class="num">1</td>
        '				<td class="date">2009-06-10 14:03</td>
        '		</tr>
        '		<tr>
        '				<td class="buyer">*天</td>
        '				<td class="size">颜色分类:黑色（中筒）</td>
        '				<td class="size">尺码:39</td>
        '				<td class="price">
        '					 <span class="num"> 79.00</span>
        '				</td>
        '				<td class="num">2</td>
        '				<td class="date">2009-06-10 14:41</td>
        '		</tr>
        '		<tr class="hover-help" date-show="false">
        '				<td class="buyer">好评</td>
        '				<td colspan="5" class="rate-content">厂家直销，三天发货，特别实惠，短靴微刮些也不怕，好像是羊皮的，款式跟图片一样，真实，效果不错，给店家加分了！</td>
        '		</tr>
        '		</tbody>
        '			</table>
        '</div>
        '<!-- 用来和前端判断有没有购买记录 -->
        '<input type="hidden" value="t" id="hasTrade">

        Try

            ' A row needs at least five cells: one property cell (five) or one per property (six
            ' or more). Header rows and the two-cell review rows ("hover-help") return Nothing here.
            Dim reads As List(Of String) = ContentAnalyse.ReadStrings(strContent, "<td", ">", "</td>")
            If reads.Count < 5 Then Return Nothing
            Dim last As Integer = reads.Count - 1

            Dim trade As New TaoBaoTrade
            Dim tmp As String

            ' Cell 0 is the buyer, the last three are the price, the quantity and the date, and
            ' the cells between hold the properties.
            trade.buyernick = reads(0).Trim
            '<th class="buyer">买家</th>
            '<th class="size">颜色分类:青山黛水</th>
            '<th class="price">成交价（元）</th>
            '<th class="num">数量</th>
            '<th class="date">交易时间</th>
            trade.buyernickLevel = "未知"

            ' A linked buyer carries a level badge image. A buyer-level name (b_ prefix, unlike
            ' the s_ prefix for shops) is mapped to text. Any other name is left as read and only
            ' becomes 未知 below if it is empty.
            If trade.buyernick.StartsWith("<a") Then
                trade.buyernick = ContentAnalyse.ReadString(trade.buyernick, "<a", ">", "</a>").Trim
                trade.buyernickLevel = ContentAnalyse.ReadString(reads(0), "http://pics.taobaocdn.com/newrank/", ".gif")
                Select Case trade.buyernickLevel.ToLower
                    Case "b_red_1"
                        trade.buyernickLevel = "一心"

                    Case "b_red_2"
                        trade.buyernickLevel = "二心"

                    Case "b_red_3"
                        trade.buyernickLevel = "三心"

                    Case "b_red_4"
                        trade.buyernickLevel = "四心"

                    Case "b_red_5"
                        trade.buyernickLevel = "五心"

                    Case "b_blue_1"
                        trade.buyernickLevel = "一钻"

                    Case "b_blue_2"
                        trade.buyernickLevel = "二钻"

                    Case "b_blue_3"
                        trade.buyernickLevel = "三钻"

                    Case "b_blue_4"
                        trade.buyernickLevel = "四钻"

                    Case "b_blue_5"
                        trade.buyernickLevel = "五钻"

                    Case "b_cap_1"
                        trade.buyernickLevel = "一皇冠"

                    Case "b_cap_2"
                        trade.buyernickLevel = "二皇冠"

                    Case "b_cap_3"
                        trade.buyernickLevel = "三皇冠"

                    Case "b_cap_4"
                        trade.buyernickLevel = "四皇冠"

                    Case "b_cap_5"
                        trade.buyernickLevel = "五皇冠"

                    Case "b_crown_1"
                        trade.buyernickLevel = "一金冠"

                    Case "b_crown_2"
                        trade.buyernickLevel = "二金冠"

                    Case "b_crown_3"
                        trade.buyernickLevel = "三金冠"

                    Case "b_crown_4"
                        trade.buyernickLevel = "四金冠"

                    Case "b_crown_5"
                        trade.buyernickLevel = "五金冠"

                End Select
            ElseIf trade.buyernick.IndexOf("<img") > 0 Then
                ' An unlinked buyer may be followed by a badge image, which is cut off.
                trade.buyernick = ContentAnalyse.ReadString(trade.buyernick, "", "<img").Trim
            End If

            ' Adds exactly one entry per item in pros, in the same order, with an empty string
            ' when that property is absent. The property cells are joined with ";" and closed
            ' with a CRLF, so a value runs after "name:" up to ";", or up to a CRLF when no ";"
            ' follows.
            Dim sizes As String = String.Join(";", reads.GetRange(1, last - 3)) & vbCrLf
            For i As Integer = 0 To pros.Count - 1
                tmp = ContentAnalyse.ReadString(sizes, pros(i).name & ":", ";")
                If tmp.Length = 0 Then
                    tmp = ContentAnalyse.ReadString(sizes, pros(i).name & ":", vbCrLf)

                End If
                trade.propertys.Add(tmp)
            Next

            tmp = reads(last - 2).Trim
            '<span class="num"> 39.00</span>
            If tmp.StartsWith("<em") Then
                tmp = ContentAnalyse.ReadString(tmp, "<em", ">", "</em>").Trim
            ElseIf tmp.StartsWith("<span") Then
                tmp = ContentAnalyse.ReadString(tmp, "<span", ">", "</span>").Trim
            End If
            trade.price = CDbl(tmp.Trim)
            trade.amount = CInt(reads(last - 1).Trim)
            trade.tradedate = CDate(reads(last).Trim)

            If trade.buyernickLevel.Length = 0 Then
                trade.buyernickLevel = "未知"
            End If

            Return trade
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function CatchItems(ByVal strContent As String) As List(Of TaoBaoItem)

        ' Collapses runs of spaces and spaces inside tag brackets so the literal "<li class=..."
        ' searches below can match. The triple replace runs first: four spaces become two, then
        ' one.
        strContent = strContent.Replace("   ", " ")
        strContent = strContent.Replace("  ", " ")
        strContent = strContent.Replace("  >", ">")
        strContent = strContent.Replace(" >", ">")
        strContent = strContent.Replace("<  ", "<")
        strContent = strContent.Replace("< ", "<")


        '02个:
        '<title>完美世界；天仙论坛1:淘宝网首页搜索"完美世界;天仙论坛1"     - 宝贝</title>
        '<li class="list-item" id="list-item-8991682832" data-nick="*男人几句话" data-title="完美世界》查斯拉夫" data-price="0.0" data-status="1" data-url="http://item.taobao.com/item.htm?id=8991682832&amp;from=s">
        Dim reads As New List(Of String)
        '<li class="list-item with-status legend-rush" data-nick="*容容" data-title="完美世界" data-price="0.0" data-url="http://item.taobao.com/item.htm?id=8770713143">
        Dim ip As Integer = 0
        ' The first item must carry exactly class="list-item". Later boundaries match any class
        ' starting with "list-item", such as "list-item with-status". The +20 skips past the
        ' current match.
        ip = strContent.IndexOf("<li class=""list-item""", ip)
        Dim ipnext As Integer
        Dim iprest As String
        Do While ip >= 0
            ipnext = strContent.IndexOf("<li class=""list-item", ip + 20)
            If ipnext > ip Then
                iprest = strContent.Substring(ip, ipnext - ip)
                reads.Add(iprest)
            Else
                ' The last chunk runs to the end of the page.
                iprest = strContent.Substring(ip)
                reads.Add(iprest)
                Exit Do
            End If
            ip = ipnext
        Loop

        Dim items As New List(Of TaoBaoItem)
        Dim item As TaoBaoItem
        Dim i As Integer

        Dim read As String
        For i = 0 To reads.Count - 1
            read = ContentAnalyse.ReadString(reads(i), "<h3", "</h3>")
            If read <> "" Then
                item = New TaoBaoItem
                '<a title="Javascript 完美世界天堂Ajax作_php网络编程图片特效教_C_Visual Basic 爱打标题党的卖家表弟_完美世界" href="http://item.taobao.com/item.htm?id=8226909997&amp;from=s" target="_blank">Javascript 完美世界天堂Ajax作_php网络编程图片特效教_C_Visual Basic 爱打标题党的卖家表弟_完美世界</a>

                item.url = ContentAnalyse.ReadString(read, "<a", "href=""", """").Trim
                ' One listing without a link or title discards the whole result, not just that
                ' item.
                If item.url.Length = 0 Then
                    Return Nothing
                End If
                item.title = CommonFunction.trimelement(ContentAnalyse.ReadString(read, "<a", ">", "</a>").Trim)
                If item.title.Length = 0 Then
                    Return Nothing
                End If


                '<li class="place">山东菏泽</li>
                item.Place = ContentAnalyse.ReadString(reads(i), "<li class=""place"">", "</li>")
                ' Place is cut at the first tag, but only when the tag is not at position 0.
                ipnext = item.Place.IndexOf("<")
                If ipnext > 0 Then
                    item.Place = item.Place.Substring(0, ipnext)
                End If

                ' The search key includes a trailing space after the tag, which the whitespace
                ' collapsing above keeps as a single space.
                read = ContentAnalyse.ReadString(reads(i), "<li class=""legend2""> ", "</li>")
                '  <span>支持拍下减库存</span><span>特别促销</span></li>
                Dim services As List(Of String) = ContentAnalyse.ReadStrings(read, "<span>", "</span>")

                item.Services = ""
                ' Joins the service labels with commas; ["支持拍下减库存","特别促销"] gives "支持拍下减库存,特别促销".
                ' The leading comma is removed below.
                For ipnext = 0 To services.Count - 1
                    item.Services = item.Services & "," & services(ipnext)
                Next
                If item.Services.Length > 0 Then
                    item.Services = item.Services.Substring(1)
                End If

                '<li class="price">
                '<b class="shipping" data-price="5.0">运费：<span id="J_shippingFee" data-value="5">5</span>元</b>
                '<b class="g_price">
                '<span class="g_price-prefix">¥</span>
                '<em class="g_price-original">32</em>
                '<del class="g_price-highlight">0.0</del>
                '<span class="g_price-suffix">元</span>
                '</b>
                '</li>
                read = ContentAnalyse.ReadString(reads(i), "<li class=""price"">", "</li>")
                Dim tmp As String = ContentAnalyse.ReadString(read, "<em>", "</em>")
                ' Price and shipping are left unset when the text is not numeric.
                If IsNumeric(tmp) Then
                    item.Price = CDbl(tmp)
                End If
                tmp = ContentAnalyse.ReadString(read, "<span class=""shipping"">运费：", "</span>")
                If IsNumeric(tmp) Then
                    item.shipping = CDbl(tmp)
                End If

                items.Add(item)
            End If
        Next

        Return items
    End Function

    Public Shared Function CatchStartDate(ByVal strContent As String) As Date
        '开始:2009年07月22日 00点24分39秒</span></li>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "开始:", "</span>", "</li>").Trim
        ' A missing start label gives the 1990-01-01 fallback. A present but malformed value can
        ' throw from ChangeDate.
        If tmp.Length > 0 Then
            Return ChangeDate(tmp)
        End If

        Return #1/1/1990#
    End Function

    ''' <summary>
    ''' Parses text shaped like "2009年07月22日 00点24分39秒" by cutting at each unit character in turn.
    ''' That sample gives 2009-07-22 00:24:39. A missing unit keeps its default, so with no markers
    ''' at all the result is 1990-01-01 01:01:01. Note that the hour, minute and second defaults are
    ''' 1, not 0.
    ''' </summary>
    Public Shared Function ChangeDate(ByVal tmp As String) As Date
        Dim ip As Integer
        Dim yy As Long = 1990
        Dim mm As Integer = 1
        Dim dd As Integer = 1
        Dim hh As Integer = 1
        Dim nn As Integer = 1
        Dim ss As Integer = 1
        ip = tmp.IndexOf("年")
        If ip > 0 Then
            yy = CLng(tmp.Substring(0, ip))
        End If
        ' When a marker is absent, IndexOf gives -1, so Substring(0) keeps the whole remainder for
        ' the next unit. When a marker is at position 0, its empty number is skipped but the text
        ' still advances past it.
        tmp = tmp.Substring(ip + 1).Trim
        ip = tmp.IndexOf("月")
        If ip > 0 Then
            mm = CInt(tmp.Substring(0, ip))
        End If

        tmp = tmp.Substring(ip + 1).Trim
        ip = tmp.IndexOf("日")
        If ip > 0 Then
            dd = CInt(tmp.Substring(0, ip))
        End If

        tmp = tmp.Substring(ip + 1).Trim
        ip = tmp.IndexOf("点")
        If ip > 0 Then
            hh = CInt(tmp.Substring(0, ip))
        End If

        tmp = tmp.Substring(ip + 1).Trim
        ip = tmp.IndexOf("分")
        If ip > 0 Then
            nn = CInt(tmp.Substring(0, ip))
        End If

        tmp = tmp.Substring(ip + 1).Trim
        ip = tmp.IndexOf("秒")
        If ip > 0 Then
            ss = CInt(tmp.Substring(0, ip))
        End If

        ' The Date constructor throws on out-of-range parts such as month 13, and CInt/CLng throw
        ' on non-numeric pieces. Callers get the exception, not the 1990 fallback.
        Return New Date(yy, mm, dd, hh, nn, ss)
    End Function

    Public Shared Function CatchEndDate(ByVal strContent As String) As Date
        '结束:2009年07月22日 00点24分39秒</span></li>
        Dim tmp As String = ContentAnalyse.ReadString(strContent, "结束:", "</span>", "</li>").Trim
        If tmp.Length > 0 Then
            Return ChangeDate(tmp)
        End If

        Return #1/1/1990#
    End Function


End Class
