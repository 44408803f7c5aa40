' Builds this form's screen definition from comma-separated records held in mXml画面定義 and copies
' them into the shared item, checkbox, radio-button and report-header tables. subXML_NoFile fills
' every record with built-in defaults and writes the whole object to mstrXml画面定義_File through
' serializer. subXml_to_項目Data splits each record on commas and passes it, with a fixed slot
' number, to a converter for its kind, so the order of calls decides which slot each record fills.
' In every record, element 0 is a placeholder that is never read, so real fields start at index 1.
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class mFrmBK0713F
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every definition record with default values, then saves the object so later runs can
    ''' read the same layout from the file. Record fields follow the column order named in Xml名称.
    ''' </summary>
    Private Sub subXML_NoFile()
        ' Column-name row that documents the field order of the item records below.
        ' subXml_to_項目Data does not pass it to any converter.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,棚卸報告書Ｆ                   ,                  ,"
        ' Worked example for the store record: Flag 1, Key 3, position (220,125), Index 1, TabStop
        ' 1, Home 3, range 0 to 99999 and at most 5 bytes of input. Each number is read through
        ' the converter's implicit string-to-number conversion, so leading zeros and the padding
        ' have no effect.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0125,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0175,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,対象日付*:     ,0001,001,0220,0175,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000007,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0400,0000,0000,0007,00000,0000,大分類                ,000000000,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0286,0000,0000,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0001,006,0220,0225,0003,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0001,008,0220,0275,0004,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0498,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0390,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0582,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' The part-number record is the only item record whose range bounds are not numeric: a
        ' blank From and a run of letters as To. sub各項目定義変換処理 keeps slot 16 as trimmed strings for
        ' this reason.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0340,0000,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0308,0000,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        ' Checkbox record layout: flag, group caption, group X, Y, width and height, then six
        ' groups of (enabled flag, X, Y, caption). Here the group sits at (220,520), is 590 by 62,
        ' and only the first two boxes are enabled.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,520,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        mXml画面定義.Xmlラジオ1 = "　Dummy,1,集計単位　　,220,450,590,062,1,152,024,アイテム別,1,388,024,メーカー別,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio record with the same layout as the checkbox records: six enabled options in a 220
        ' by 300 group, all at X 60 and stepping down 40 pixels each, from Y 40 to Y 240.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

        ' Report column captions, one per element after the placeholder. Empty trailing elements
        ' pad every header row to the same width.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,メーカー,部門,前回棚卸在庫,仕入,移動,原価率,売上,帳簿在庫,棚卸在庫,ロス,粗利率,振替,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,粗利率,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,部門,部門名称,ﾒｰｶｰ,ﾒｰｶｰ名称,分類小計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        ' Passing False to StreamWriter overwrites any existing file rather than appending to it,
        ' so the saved definition always matches these defaults exactly.
        Dim writer As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(writer, mXml画面定義)
        ' Closing the writer flushes the buffered XML to disk. Without it, the file could be left
        ' incomplete.
        writer.Close()
    End Sub

    ''' <summary>
    ''' Copies every record in mXml画面定義 into the global tables. mXml画面定義 must already be filled, for
    ''' example by subXML_NoFile, before this is called.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        gudt項目Data(0).mintHome = 14

        ' The trailing comma on each record adds one empty element at the end of the array. The
        ' converters never read it because they index fixed positions only.
        Dim strRec As String() = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strRec, 0)

        strRec = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strRec, 1)

        strRec = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strRec, 2)

        strRec = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strRec, 3)

        strRec = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strRec, 4)

        strRec = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strRec, 5)

        strRec = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strRec, 6)

        strRec = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strRec, 7)

        strRec = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strRec, 8)

        strRec = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strRec, 9)

        strRec = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strRec, 10)

        strRec = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strRec, 11)

        strRec = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strRec, 12)

        strRec = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strRec, 13)

        strRec = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strRec, 14)

        strRec = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strRec, 15)

        strRec = Split(mXml画面定義.Xml品番, ",")
        ' Slot 16 must stay the part-number record, because sub各項目定義変換処理 uses that slot number to
        ' keep the range bounds as strings. Moving this call to another slot would send the
        ' letters through numeric conversion and fail.
        Call sub各項目定義変換処理(strRec, 16)

        strRec = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strRec, 17)

        strRec = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strRec, 18)

        strRec = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strRec, 19)

        strRec = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strRec, 20)

        strRec = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strRec, 21)

        strRec = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strRec, 22)

        strRec = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strRec, 23)


        ' Checkbox and radio tables are filled from slot 1 upward, unlike the item table, which
        ' starts at slot 0 for the title.
        strRec = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strRec, 1)

        strRec = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strRec, 2)

        strRec = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strRec, 1)

        strRec = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strRec, 2)

        strRec = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strRec, 3)

        strRec = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strRec, 1)

        strRec = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strRec, 2)

        strRec = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strRec, 3)

        strRec = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strRec, 4)

        ' The printer name is copied directly, with no splitting.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand uses the same comma format, but it is handled by its own converter and has
        ' no fixed slot number.
        strRec = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strRec)

    End Sub
    'チェックボックス項目定義変換処理
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Copies the 30 fields after the placeholder into slot intI by fixed position. A record
        ' with fewer than 31 elements raises an index error, and a non-numeric value in a numeric
        ' position fails during the implicit conversion.
        gudtチェックボックス項目Data(intI).mintFlag = strData(1)
        gudtチェックボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intI).mintLocationX = strData(3)
        gudtチェックボックス項目Data(intI).mintLocationY = strData(4)
        gudtチェックボックス項目Data(intI).mintSizeWidth = strData(5)
        gudtチェックボックス項目Data(intI).mintSizeHeight = strData(6)
        gudtチェックボックス項目Data(intI).mblnchkNm1Flag = strData(7)
        gudtチェックボックス項目Data(intI).mintchkNm1_X = strData(8)
        gudtチェックボックス項目Data(intI).mintchkNm1_Y = strData(9)
        gudtチェックボックス項目Data(intI).mstrchkNm1 = strData(10)
        gudtチェックボックス項目Data(intI).mblnchkNm2Flag = strData(11)
        gudtチェックボックス項目Data(intI).mintchkNm2_X = strData(12)
        gudtチェックボックス項目Data(intI).mintchkNm2_Y = strData(13)
        gudtチェックボックス項目Data(intI).mstrchkNm2 = strData(14)
        gudtチェックボックス項目Data(intI).mblnchkNm3Flag = strData(15)
        gudtチェックボックス項目Data(intI).mintchkNm3_X = strData(16)
        gudtチェックボックス項目Data(intI).mintchkNm3_Y = strData(17)
        gudtチェックボックス項目Data(intI).mstrchkNm3 = strData(18)
        gudtチェックボックス項目Data(intI).mblnchkNm4Flag = strData(19)
        gudtチェックボックス項目Data(intI).mintchkNm4_X = strData(20)
        gudtチェックボックス項目Data(intI).mintchkNm4_Y = strData(21)
        gudtチェックボックス項目Data(intI).mstrchkNm4 = strData(22)
        gudtチェックボックス項目Data(intI).mblnchkNm5Flag = strData(23)
        gudtチェックボックス項目Data(intI).mintchkNm5_X = strData(24)
        gudtチェックボックス項目Data(intI).mintchkNm5_Y = strData(25)
        gudtチェックボックス項目Data(intI).mstrchkNm5 = strData(26)
        gudtチェックボックス項目Data(intI).mblnchkNm6Flag = strData(27)
        gudtチェックボックス項目Data(intI).mintchkNm6_X = strData(28)
        gudtチェックボックス項目Data(intI).mintchkNm6_Y = strData(29)
        gudtチェックボックス項目Data(intI).mstrchkNm6 = strData(30)
    End Sub

    'ラジオボックス項目定義変換処理
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Same positional mapping as the checkbox converter, written to the radio table. Both
        ' record kinds must therefore keep an identical field order.
        gudtラジオボックス項目Data(intI).mintFlag = strData(1)
        gudtラジオボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intI).mintLocationX = strData(3)
        gudtラジオボックス項目Data(intI).mintLocationY = strData(4)
        gudtラジオボックス項目Data(intI).mintSizeWidth = strData(5)
        gudtラジオボックス項目Data(intI).mintSizeHeight = strData(6)
        gudtラジオボックス項目Data(intI).mblnchkNm1Flag = strData(7)
        gudtラジオボックス項目Data(intI).mintchkNm1_X = strData(8)
        gudtラジオボックス項目Data(intI).mintchkNm1_Y = strData(9)
        gudtラジオボックス項目Data(intI).mstrchkNm1 = strData(10)
        gudtラジオボックス項目Data(intI).mblnchkNm2Flag = strData(11)
        gudtラジオボックス項目Data(intI).mintchkNm2_X = strData(12)
        gudtラジオボックス項目Data(intI).mintchkNm2_Y = strData(13)
        gudtラジオボックス項目Data(intI).mstrchkNm2 = strData(14)
        gudtラジオボックス項目Data(intI).mblnchkNm3Flag = strData(15)
        gudtラジオボックス項目Data(intI).mintchkNm3_X = strData(16)
        gudtラジオボックス項目Data(intI).mintchkNm3_Y = strData(17)
        gudtラジオボックス項目Data(intI).mstrchkNm3 = strData(18)
        gudtラジオボックス項目Data(intI).mblnchkNm4Flag = strData(19)
        gudtラジオボックス項目Data(intI).mintchkNm4_X = strData(20)
        gudtラジオボックス項目Data(intI).mintchkNm4_Y = strData(21)
        gudtラジオボックス項目Data(intI).mstrchkNm4 = strData(22)
        gudtラジオボックス項目Data(intI).mblnchkNm5Flag = strData(23)
        gudtラジオボックス項目Data(intI).mintchkNm5_X = strData(24)
        gudtラジオボックス項目Data(intI).mintchkNm5_Y = strData(25)
        gudtラジオボックス項目Data(intI).mstrchkNm5 = strData(26)
        gudtラジオボックス項目Data(intI).mblnchkNm6Flag = strData(27)
        gudtラジオボックス項目Data(intI).mintchkNm6_X = strData(28)
        gudtラジオボックス項目Data(intI).mintchkNm6_Y = strData(29)
        gudtラジオボックス項目Data(intI).mstrchkNm6 = strData(30)
    End Sub


    '各項目定義変換処理
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Maps fields 1 to 18 of an item record by position. The name keeps its padding spaces
        ' because it is not trimmed.
        gudt項目Data(intI).mstrName = strData(1)
        gudt項目Data(intI).mintFlag = strData(2)
        gudt項目Data(intI).mintKey = strData(3)
        gudt項目Data(intI).mintPosX = strData(4)
        gudt項目Data(intI).mintPosY = strData(5)
        gudt項目Data(intI).mintIndex = strData(6)
        gudt項目Data(intI).mintTabStop = strData(7)
        gudt項目Data(intI).mintHome = strData(8)
        gudt項目Data(intI).mintOrder = strData(9)
        gudt項目Data(intI).mintNoteFlag = strData(10)
        gudt項目Data(intI).mstrNoteContents = strData(11)
        ' The text-transfer flag is taken from the record only when Flag is 1 and is forced to 0
        ' otherwise. For example, the year-month record has Flag 0, so it gets 0 even though its
        ' own column holds 1, while the store record has Flag 1 and gets 1.
        If gudt項目Data(intI).mintFlag = 1 Then
            gudt項目Data(intI).mintToTxtFlag = strData(12)
        Else
            gudt項目Data(intI).mintToTxtFlag = 0
        End If

        ' Only slot 16 keeps its range bounds as trimmed strings. Every other slot converts them
        ' to Long, which would fail on the part-number record's blank and letter values.
        If intI = 16 Then
            gudt項目Data(intI).mstrInitFrom = strData(13).Trim
            gudt項目Data(intI).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(intI).mlngInitFrom = strData(13)
            gudt項目Data(intI).mlngInitTo = strData(14)
        End If
        ' Maximum input byte count and copy flag are converted to numbers here. The two memo
        ' fields after them are copied as raw, untrimmed text.
        gudt項目Data(intI).mintNnsMaxByte = strData(15)
        gudt項目Data(intI).mintCopyFlag = strData(16)
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)
    End Sub
End Class
