' Finds one of the two-letter codes US, AE, SA or CY inside a text and returns the first code
' found. Two public shared functions run the same scan over identical local arrays, so for any
' input they return the same value. The class also keeps public shared arrays of names and codes.
' The functions scan their own local arrays instead of these fields, so editing a field does not
' change what they return. No state passes between calls, and the functions need no call order.
Imports System.Web.HttpContext

Namespace Alrino.Web
Public Class IpCommon
#Region "国家ip库"
    ''' <summary>
    ''' Chinese-language names of countries and regions. Some names appear more than once, such as
    ''' "日本" and "卡塔尔". Being Public Shared and mutable, any code in the process can replace an
    ''' element, and every caller then sees the change.
    ''' </summary>
    Public Shared CountryName As String() = {"东帝汶", "越南", "文莱", "中国", "中国台湾", "中国澳门", "中国香港", "亚美尼亚", "以色列", "伊拉克", "伊朗", "保加利亚", "克罗地亚", "北马其顿", "卢森堡", "印度尼西亚", "叙利亚", "吉尔吉斯斯坦", "哈萨克斯坦", "图瓦卢", "土库曼斯坦", "土耳其", "塔吉克斯坦", "韩国", "摩洛哥", "摩尔多瓦", "泰国", "索马里", "沙特阿拉伯", "俄罗斯", "菲律宾", "乌兹别克斯坦", "乌统计组织", "乌克兰", "白俄罗斯", "瑞士", "马尔代夫", "马来西亚", "罗马尼亚", "列支敦士登", "老挝", "科威特", "日本", "加纳", "柬埔寨", "捷克", "喀麦隆", "卡塔尔", "库克群岛", "开曼群岛", "肯尼亚", "卡塔尔", "约旦", "英国", "印度", "萨尔瓦多", "乌拉圭", "阿鲁巴", "巴林", "巴拿马", "安提瓜和巴布达", "比利时", "阿尔巴尼亚", "安道尔", "阿联酋", "安提瓜与巴布达", "奥地利", "澳大利亚", "亚美尼亚", "阿塞拜疆", "阿拉伯联合酋长国", "阿根廷", "阿尔及利亚", "埃及", "埃塞俄比亚", "爱尔兰", "爱沙尼亚", "安哥拉", "阿富汗", "安圭拉", "安提瓜", "安提瓜和巴布达", "巴勒斯坦", "巴巴多斯", "巴拉圭", "孟加拉", "巴哈马", "白俄罗斯", "巴基斯坦", "波多黎各", "巴拿马", "贝宁", "布基纳法索", "布隆迪", "巴林", "玻利维亚", "不丹", "南非", "厄瓜多尔", "俄罗斯", "格鲁吉亚", "佛得角", "丹麦", "തombois", "多米尼克", "多米尼亚", "多米尼加", "德国", "东帝汶", "刚果民主共和国", "刚果", "加拿大", "赤道几内亚", "哥斯达黎加", "哥伦比亚", "古巴", "几内亚", "圭亚那", "冈比亚", "哥斯达黎加", "伯利兹", "贝宁", "加蓬", "格林纳达", "格陵兰", "格林那达", "格鲁吉亚", "各国", "刚果 - 金沙萨", "刚果 - 布拉柴维尔", "沙特阿拉伯", "老挝", "开曼群岛", "加利福尼亚", "科威特", "卢森堡", "多米尼亚", "马拉维", "已发布", "马绍尔群岛", "Mauritius", "墨西哥", "摩纳哥", "蒙古", "蒙特塞拉特", "蒙特内哥罗", "尼加拉瓜", "新西兰", "尼加拉瓜", "尼日利亚", "尼日利亚联邦共和国", "尼日利亚联邦政府", "尼日利亚共和国", "尼日利亚政府", "纽埃", "纽埃岛", "努努阿夫", "日本", "瑞典", "瑞士", "塞拉利昂", "塞拉利昂联邦", "塞拉利昂联邦政府", "塞拉利昂共和国", "塞拉利昂政府", "索马里", "索马里共和国", "苏里南", "所罗门群岛", "塔吉克斯坦", "坦桑尼亚", "汤加", "汤加王国", "土库曼斯坦", "图瓦卢", "危地马拉", "危地马拉共和国"}

    ''' <summary>
    ''' The arrays on this line and the next two each hold the same 34 entries as the local arrays
    ''' in the functions below. Codes sit at indexes 0 to 2 and at 16, 27 and 29, with empty strings
    ''' elsewhere. They are separate array objects, so writing to one leaves the others unchanged.
    ''' </summary>
    Public Shared ShengNameE As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
    Public Shared ShengName As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
    Public Shared ShengName_Country As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
    ''' <summary>
    ''' Most entries are a Chinese name followed by a Latin-script form in parentheses. Empty
    ''' entries and a few bare codes such as "SA", "US", "AE" and "CY" are mixed in, and element 0
    ''' is empty.
    ''' </summary>
    Public Shared CountryNameAll As String() = {"", "欧沃格林德(Overgrind)", "艾克西恩提镇(Axientinel)", "末日平原(Apocalypse Plains)", "德登德斯(Donder Downs)", "莫拉罗山(Moralort Mountain)", "金碧荒岗(Goldgrass Hillock)", "鬼骑士丘陵(Ghostrider Hills)", "库格尔(Kookgil)", "卡尔珊尼斯(Calsonince)", "沃克尔林恩(Vockelynn)", "萨利莱斯(Salalith)", "普瑞尔(Pryal)", "纳克拉拉一(Nakkara 1)", "波罗(Poron)", "模拟器(Mock Up)", "", "克拉萨斯(Kalassus)", "杜士特(Dutsaud)", "蒂法纳尼(Dhifanani)", "贝罗戈特(Berrygot)", "阿拉卡尼丽(Arkalacnil)", "艾索科(Aesoco)", "萨克三(Sark 3)", "维贾亚尼(Vjatnjorz)", "", "泰伦斯塔一(Telenesta 1)", "特克鲁斯(Telkrud)", "萨米亚(Samiam)", "奎纳斯(Qeanas)", "普溪(Pudgi)", "明尼吉斯二(Minijis 2)", "杰萨里一(Jessary 1)", "杰索德利斯(Jesaudealis)", "费尔昆(Fegkun)", "菲尔尼(Felny)", "埃迪姆一(Dedimm 1)", "代恩考斯(Daenkaus)", "克劳迪(Crdaui)", "", "贝尔格拉(Balkgra)", "阿尔塞查(Ahlessarca)", "科尔(Korll)", "卡塞克(Khasek)", "欣克齐一(Hjadjizz I)", "卡赫克斯一(Kahhex 1)", "易卜拉欣二(Ibrahim 2)", "伊莱蒂(Idijtee)", "霍顿(Heddon)", "哈图塔瑞(Hadhutari)", "古得奇一(Gudhetj 1)", "冈多(Gondor)", "弗尔勒(Ferlne)", "凡塔罗一(Fantaros 1)", "范多尔二(Fandola 2)", "福南杰(Fanengi)", "埃尔戴亚(Eldaia)", "艾利米(Ellimee)", "杰度尤(Giddyup)", "法尔洛克(Farlock)", "", "德拉加斯塔二(Delgast 2)", "达鲁斯(Darus)", "康康(Kankan)", "凯拉迪(Kyradi)", "凯默拉(Kyemorar)", "奇瑞丝二(Kyrise 2)", "科塔纳二(Kotdana 2)", "柯里库(Kotliku)", "科罗莱丝(Korolise)", "金赫尔古(Kurhjal Gu)", "考奇(Koji)", "库玛俄(Kyumiao)", "卡拉(Kalar)", "", "卡里克(Kalik)", "卡尔斯(Kalz)", "卡尤尔(Kayul)", "卡尤马辛(Kayumalseen)", "贾布尔(Jabul)", "印西恩(Intsian)", "伊艾(Io-ea)", "山梅斯(Ishamaes)", "SA", "伊古拉尔(Ihgulal)", "句句拉(Jujulla)", "吉特度(Jitdurg)", "基巴丽(Kibaari)", "卡提(Katti)", "卡纳雅斯(Kanagas)", "范德伯(Farthber)", "埃塔荷杜(Etyahadu)", "艾尔伯(Elperror)", "艾尔赛(Elciss)", "艾兰兹雅(Eilanziya)", "道柏(Dotter)", "度度(Dudu)", "爱卡天(Eykhantiy)", "艾卡鲁度(Eykharudu)", "昂哈拉(Urhara)", "吾克泥(Ukhine)", "", "伍布哥(Wubbogar)", "瓦姆比(Wambi)", "科威迪(Kouweidee)", "比林纳(Bilinna)", "苏泰(Suthae)", "萨克五(Sark 5)", "瑞卡美拉(Reykameera)", "拉维瑞纳(Raviri)", "派提恩(Paetui)", "诺乌凯(Noukai)", "", "曼苏罗一(Mansuur I)", "孟克(Monkey)", "米南布尔(Minambul)", "密拉库鲁(Mirakul)", "米特里奇(Methridge)", "迈顿二(Maeden 2)", "迈亚(Mya)", "蒙古尔(Mongol)", "马林马(Malinma)", "马他达德(Madadda)", "马布拉(Mabula)", "莉媞欧德(Liathorde)", "", "卡希提(Kahithi)", "卡塔帕马(Katapama)", "卡斯拉伦特(Kashlarent)", "卡尔六(Kal 6)", "卡纳比米(Kanabimi)", "卡利(Kali)", "卡拉美克(Kaulamiku)", "卡卡尼恩(Kakanion)", "吉娜欧克(Jinaok)", "吉娜傲库(Jinaäkku)", "伊尔恩(Ilean)", "伊拉利(Ilari)", "赫因六(Huin 6)", "乎罗(Hoolo)", "黑弗顿(Heyphneton)", "哈罗库蕾(Haloukure)", "冈沙祖萨(Gonsazusa)", "", "冈沙烈舶(Gonsalee-Po)", "戈提斯(Gotsu)", "欧尔安(Olhan)", "尤尔曼(Uhrulman)", "吉瑞克(Jill)", "伊米多(Imindoo)", "斯萨里恩(Salliun)", "普林普剎(PuePro-Pra)", "欧葛辛(Ogthin)", "阿库黛斯(Ahkudes)", "阿卡米妮(Akkamini)", "若乌提斯(Raoutis)", "娜蒂纳丽(Nadinali)", "穆斯伏(Missfu)", "里克西(Rakksi)", "基诺特(Kinothe)", "", "北欧尼亚(NordNeia)", "卡尔塔尼(Kartani)", "伊斯提亚(Isthia)", "伊兹二(Iizz 2)", "法斯楠(Fathnaan)", "艾尔勒(Eyrle)", "达斯托(Dastor)", "客岩(Keeayn)", "康陶(Kangtao)", "卡米纳兹(Kaminaz)", "卡尔启(Kalji)", "卡卡胡(Kanhaahu)", "吉-多尔(Gee-Dor)", "", "印普利(Impleey)", "西渥文(Seyvarin)", "舍多斯塔一(Seddowstah 1)", "许沛利(Suipolly)", "萨拉凯斯(Selakes)", "苏克(Suhk)", "筛哲(Shyri)", "栅格(SHGR)", "萨卡瑞斯(Sakareece)", "史芬尼斯二(Siphnesas 2)", "萨尔吕利娜(Seroulina)", "萨维斯(Saavis)", "", "萨克三(Sark 3)", "萨洛格鲁(Shallogluu)", "养鹅场(Goose Yard)", "多利(Dory)", "希尔弗拉克(Thilfra'kk)", "泰尤萨斯塔(Deyoseestar)", "登德(Dinod)", "迪尔利纳二(Drillina 2)", "迪洛里斯克(Drillisk)", "迪昂娜(Delona)", "", "", "迪尔斯托卡(Difostoca)", "迪法洛酷(Difaalku)", "迪夫提楠(Difethnan)", "迪维拉(Dibieor)", "迪巴利斯(Dibalas)", "戴塔伊斯(Diatais)", "迪亚布度(Diabudu)", "", "迪阿什(Dhiiaash)", "迪阿发比乌(Dhiiafubeau)", "迪恩亚(Deenia)", "迪康尼(Dekxenie)", "蒂南(Dinan)", "迪葛欧拉(Digoilla)", "迪弗欧利(Difoori)", "迪菲欧斯托(Difos-To)", "迪阿拉(Deora)", "梦想之家(Dreamsapolis)", "迪纳狄皮斯(Dinardians)", "迪穆阿斯(Dimuas)", "迪莫拉(Dimora)", "US", "迪尔拜(Deerbay)", "黛克丝拉(Daxala)", "黛亚里斯(Dayawalis)", "戴尔格(Daerge)", "达肯努(Dakennu)", "代尔拉达斯(CyaDellardus)", "科斯(Coz)", "科索(Cossugt)", "卡斯夏塔二(Cassiata 2)", "卡里玛(Calima)", "布瓦里纳(Buwarina)", "", "柏欧克隆(Boakkalon)", "博玛科颂(Bamakoson)", "阿邦(Abang)", "福斯特(Foster)", "", "严厉法官(Hard Judge)", "以太(Aether)", "瑔得尔(Kandel)", "SA", "索普伊(Sopohm)", "阿姆拉(Amla)", "伊钥克(illic)", "AE", "森拉(Cenla)", "许菲加博二(Xufeng Gabo 2)", "赛伦(Celun)", "日记(Diary)", "蔓哲(Difuanj)", "克什拉(Kurcelah)", "恐吓(Horror)", "奥妮芙一(Honefoss 1)", "沙兹媛(Hazyuhan)", "格林纳达B.III(Grenada B.III)", "弗雷茵(Freinn)", "法兹兰(fathzaallan)", "艾洛尼(Eeloni)", "阿默德三(Amad 3)", "杜瑟伐北西亚星(Donsefarbils Star)", "德英尔(Denghugr)", "", "撒谎者(D-Alarur)", "卡特尼斯(Catenice)", "宁思特(Bingxtse)", "穗娜(Binsnee)", "贝纳哲(Bevenjie)", "贝-莱(Bae-Lai)", "百唐恩二(Bakshangan's Codicil)", "阿卡及(Almachg)", "艾伯特四(Albert 4)", "阿法乌尼(Alfaotani)", "", "弗罗能(Flornn)", "弗凯提(Vuikett)", "弗拉拉特(Frarrat)", "史帝洛Ⅱ(Steely Ⅱ)", "沙巴殊涯(Shabashii)", "叶顿(Yethon)", "亚提(Yada)", "昂巴(Umbada)", "邬赛朵(Usido)", "", "唯特拉姆(Vtlam)", "屋宇呼天(Into the Sky)", "唯唯(Vivi)", "乌金兰德(Uklund)", "乌格尔婀(Ugelua)", "乌德门(Uldmen)", "毛毯是天堂(Uticwhogou)", "唯鸿(Template Victory)", "威姆拉(Wimla)", "尤隆莫亚二(UsterolMah 2)", "席乌莱斯(Theules)", "提伊三(Tij 3)", "塔伦抓未乔拉(Talun Za Wicola)", "塔哥(Tarho)", "唐比(Tangbe)", "特斯都都拉(Tesudula)", "偷滴(TaoDi)", "滔丝(Taus)", "翰兰之杯(Tameranza)", "塔尔那(Tarnail)", "US", "图丽(Tullev)", "图图塔迪(TuTuTatie)", "塔图伊斯坦(Tatooisan)", "提塔托(TatoTo)", "塔斯灵(Tasling)", "塔仑多安(Talon Daan)", "塔卡托(Takato)", "塔吉伊(Taih Jeuh)", "塔多斯(Tadoss)", "塔德奥尔(Tadorer)", "塔多科(Tadoko)", "夏琴汇(Xiaqinhui)", "萨度提斯(Sastudtis)", "再生(Half-same-all-come)", "塞恩(Sayn)", "萨洛米宁(Salominin)", "塞丽希(Selinth)", "萨凡玛丽(Savamary)", "萨撒塞丽波卡洛斯(SasSeribokaros)", "萨罗脱(Saluht)", "US", "萨蒂卡拉(Sathikara)", "萨梯(Sato)", "司希婷(Sheshiting)", "斯克拉伽(SCRA.G.A)", "思考者(Skien)", "斯凯撒(Skaisa)", "", "思晓月(Xiao-ui Si)", "思维瑀(Si-Winyu)", "桑斯(Sungs)", "斯沃(Svo)", "苏亚哈提(Suya Haati)", "宿桥(Xuqqiau)", "瑞亚乌1014(Reaau1014)", "日照(Risheau)", "雷亚锦亭(Reakamting)", "拉猴(Larhau)", "坟场(Par' Yar)", "正真木(ChinMur)", "女儿迪(Luhr D)", "枫提(Fonti)", "奥尔巴尼(origanui)", "", "翁睑匠(Onibiet)", "爱拉利斯(ERI-llis)", "安德瑞格(Anderegg)", "大黎(Great Lee)", "陶伏(Steav)", "斯巴拉伽(Sparaga)", "桑托(Sunttalo)", "森塔扎(Sentraza)", "杉那(Seena)", "斯里-慕瓦(Shri-moohwan)", "", "CY", "", "", "", "", ""}
#End Region

    ''' <summary>
    ''' Scans Content for each non-empty code in array order and returns the partner entry at the
    ''' same index. With "AE" found first, for example, it returns "AE".
    ''' </summary>
    Public Shared Function GetCountryConvertSheng(Content As String) As String
        ' The two arrays are paired by index, so they must keep the same length and order; a
        ' shorter countryNames would throw IndexOutOfRangeException at the return. Both arrays
        ' have identical contents, so the value returned is the matched code itself. Both are
        ' built fresh on every call.
        Dim shengNames As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
        Dim countryNames As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
        ' The first hit wins, so array order decides ties. For "CY-SA", index 27 ("SA") is tested
        ' before index 29 ("CY"), and the result is "SA". Indexes 1 and 2 repeat "US" and can
        ' never match, because index 0 has already returned for any text containing "US".
        For i As Integer = 0 To shengNames.Count() - 1
            ' This is a substring test, so "US" is also found inside longer text such as "USA". An
            ' empty entry would be found in every text, so it is passed over.
            ' String.IndexOf(String) compares using the current culture and is case-sensitive, so
            ' "us" does not match "US".
            If shengNames(i) <> "" AndAlso Content.IndexOf(shengNames(i)) <> -1 Then
                ' Ends the loop at the first match; later codes are not checked.
                Return countryNames(i)
            End If
        Next
        ' Reached when none of the four codes occurs, including for an empty Content. A Nothing
        ' Content never gets here: index 0 is non-empty, so the first IndexOf call throws
        ' NullReferenceException.
        Return ""
    End Function

    ''' <summary>
    ''' Runs the same scan over the same arrays in the same order as GetCountryConvertSheng. If
    ''' either function's arrays are edited, the other must be changed to match, or the two will
    ''' start giving different results.
    ''' </summary>
    Public Shared Function GetShi(Content As String) As String
        Dim shengNames As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
        Dim countryNames As String() = {"US", "US", "US", "", "", "", "", "", "", "", "", "", "", "", "", "", "AE", "", "", "", "", "", "", "", "", "", "", "SA", "", "CY", "", "", "", ""}
        ' Index i pairs shengNames(i) with countryNames(i), so both arrays must stay the same
        ' length. "US" at index 0 shadows its copies at 1 and 2.
        For i As Integer = 0 To shengNames.Count() - 1
            ' The test is the same culture-sensitive, case-sensitive substring search as in
            ' GetCountryConvertSheng. "Cyprus" therefore does not match "CY", while "CYPRUS"
            ' matches "CY" at index 29 unless "US", tested first at index 0, is also present. Here
            ' it is, so the result is "US".
            If shengNames(i) <> "" AndAlso Content.IndexOf(shengNames(i)) <> -1 Then
                ' Returns at the first match; for "SA and AE", index 16 ("AE") comes before 27
                ' ("SA"), giving "AE".
                Return countryNames(i)
            End If
        Next
        ' Returned when no code occurs anywhere in Content. A Nothing Content throws at the first
        ' IndexOf instead.
        Return ""
    End Function

End Class
End Namespace
