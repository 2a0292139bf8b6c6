Imports System.Text


Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form
    '--------------------------------------------------------------------
    Public Function ShowDlg(ByRef rOwner As frmMain) As Boolean
        ' The owner is kept in objOwner for the rest of the form's life. rOwner and objOwner refer
        ' to the same object from here on, so reading either gives the same values.
        objOwner = rOwner

        ' In English mode no help tooltips are set here. Only the font-name tooltips further down
        ' are set in both modes.
        If g.EN Then
            'ToolTip設定
        Else
            'ToolTip設定
            ToolTip1.SetToolTip(cmbAnaLevel, "ページ補正の処理レベルを指定します。")
            ' Each SetToolTip call ties one fixed text to one control. Nothing later in this
            ' method reads these texts back, except the GetToolTip calls that copy one control's
            ' text onto a partner control. So most of these calls can be reordered freely.
            ToolTip1.SetToolTip(txt上下グループ融合割合, "領域を取得したとき、文字と文字との間の句読点や空白などで領域が分断されたとき、融合割合に従って一つの領域と判定します。")
            ToolTip1.SetToolTip(chk一文字行グループ削除, "縦方向に１文字しかない領域を取得した場合、これを章タイトルか、検出失敗したノンブルと判断して、これを余白除去の対象とします。")
            ' The vbCrLf inside the string makes the tooltip show two lines. The trailing
            ' underscore only continues the statement, so both pieces become a single argument.
            ToolTip1.SetToolTip(txtBWLevel, "余白除去の判断対象となる２値化レベルを設定します。" & vbCrLf & _
                                            "指定レベル以上のピクセルは空白と見なされます。")
            ToolTip1.SetToolTip(txtInvelid, "ページのエッジ部分を無効にすることで、エッジの汚れを余白判断から除外します。" & vbCrLf & _
                                            "ただし、エッジ部分が常に無視されることに注意してください。")
            ToolTip1.SetToolTip(txtInflate, "余白除去後の画像領域を、指定したピクセルだけ膨らませます。")
            ToolTip1.SetToolTip(txtLimit, "余白除去のされすぎを防止するため、最小領域のリミットを画像サイズのパーセンテージで指定します。")
            ToolTip1.SetToolTip(txtNovel初期仮定文字幅, "スキャンした小説の想定される文字サイズをpixelで指定します。")
            ToolTip1.SetToolTip(txtDust, "指定ピクセル幅のピクセルを、ゴミとして無視します。" & vbCrLf & _
                                         "あまり大きな値を指定すると、画像が欠損しますので注意してください。")
            ToolTip1.SetToolTip(chkTopReverse, "表紙ページを見開きでスキャンした際に、本文の見開きとは方向が逆となるのを防止します。")
            ToolTip1.SetToolTip(btnForeColor, "前景の色を指定します。青空テキストの場合、本文の文字色となります。")
            ToolTip1.SetToolTip(btnBackColor, "背景の色を指定します。画像の場合、余白の色となります。")

            ' This text tells the user how the zoom factor turns page pixels into inches: pixels ÷
            ' 72 × factor. For example, a 1440-pixel side with a factor of 0.999 gives 1440 ÷ 72 ×
            ' 0.999 = 19.98 inches.
            ToolTip1.SetToolTip(numPdfZoom, "PDFを出力する際のページ補正率を指定します。ページの縦横Pixel÷72×補正率＝縦横インチ数となります。" & vbCrLf & _
                                            "なお、補正率として1.000を指定すると2012/3月以前のSonyReaderではページが小さく表示されるバグがあるので、ChainLPでは補正率が0.999になるよう強制するオプションがあります。")
            ToolTip1.SetToolTip(chkPdfZoomFix999, "チェックするとPDFを出力する際のページ補正率の設定を無視してページ補正率を0.999で固定します。" & vbCrLf & _
                                                  "これは古いReaderの表示バグに対応するためのオプションです。")
            ToolTip1.SetToolTip(cmbPdfVersion, "PDFを出力する際のPDFバージョンを設定します。但し、内部ヘッダが書き換わるだけで、とくにフォーマットが変化したりはしません。")
            ToolTip1.SetToolTip(chkIsColor, "ファイルを入力した際、画像がカラーかどうか検索することで、自動的に挿絵ページを見つけます。" & vbCrLf & _
                                            "但し、モノクロの挿絵ページは判定できません。")
            ToolTip1.SetToolTip(numColorLimit, "カラーチェックするページ数リミットを設定します。" & vbCrLf & _
                                               "但し、'0'を設定すると全ページをチェックします。")
            ToolTip1.SetToolTip(numColorCheckLevel, "カラーチェック時のレベルを指定します。" & vbCrLf & _
                                                    "RGBの差が幾つ以上かによってカラーであると判断します。値が小さいほど感度が良くなります。")
            ToolTip1.SetToolTip(chkInputSubFolder, "フォルダを入力するときサブフォルダも対象とします。")
            ToolTip1.SetToolTip(txtFigFilenameChar, "カラーページとしたい、連番ファイル名に含まれる文字を、カンマ区切りで指定して下さい。")
            ToolTip1.SetToolTip(chkFigCompulsion, "ファイルを入力した際、すべてのページに挿絵のチェックを付けます。")
            ToolTip1.SetToolTip(chkIsPDFColor, "PDFファイルを入力した際、画像ごとの色深度からカラーかどうか判定して、自動的に挿絵ページとします。")

            ToolTip1.SetToolTip(chkGetAuthor, "フォルダ名または圧縮ファイル名から著者名を抽出します。")
            ToolTip1.SetToolTip(cmbGetAuthor, "著者名を抽出する際の括弧記号の種類を指定します。")
            ToolTip1.SetToolTip(chkChangeTitle, "タイトルと著者名を入れ替えます。")
            ToolTip1.SetToolTip(chkTrimKakko, "タイトルに含まれた括弧記号を除去します。")
            ToolTip1.SetToolTip(chkVolume, "括弧記号を除去するとき、(1)や(上)などの巻数を除外します。")
            ToolTip1.SetToolTip(cmbInitial, "タイトルと著者にイニシャルを付加して、電子書籍端末でタイトルを探しやすくします。" & vbCrLf & _
                                            "但し、読み変換を行ってイニシャル抽出を行いますので、読み変換が設定されている必要があります。")
            ToolTip1.SetToolTip(chkDocTitleReading, "タイトルと著者のフリガナ(またはローマ字)を文書情報として採用します。")
            ToolTip1.SetToolTip(chkAozoraTitle, "青空文庫テキストから文書情報を取得します。")

            ToolTip1.SetToolTip(chkGetMokuji, "ファイル名から目次テキストを抽出します。")
            ToolTip1.SetToolTip(cmbGetMokuji, "目次テキストを抽出する際の括弧記号の種類を指定します。")
            ToolTip1.SetToolTip(chkAutoRoma, "文書情報をローマ字に自動変換します。")
            ToolTip1.SetToolTip(chkOutlineRoma, "青空テキストから目次を抽出したときに、目次をローマ字に自動変換します。")
            ToolTip1.SetToolTip(chkAutoYomi, "タイトルや著者からフリガナを自動的に取得します。")
            ToolTip1.SetToolTip(cmbParse, "MeCabの機能を使用して読みを変換します。但し、MeCabのインストールが必須です。")
            ToolTip1.SetToolTip(chkWakati, "読み変換を行う際の方法を設定します。")
            ToolTip1.SetToolTip(txtFileTop, "連番ファイルの先頭につける文字を指定します。")
            ToolTip1.SetToolTip(chkFileNum, "チェックすると出力ファイル名を連番にします。" & vbCrLf & _
                                            "チェックしない場合は元のファイル名を採用します。但し、分割される場合は _2 といった形で末尾に分割連番が付きます。")
            ToolTip1.SetToolTip(numFileNum, "連番ファイル出力時の桁数を指定します。" & vbCrLf & _
                                            "5桁を指定した場合は、ファイル名はP00001の形式となります。")
            ToolTip1.SetToolTip(chkFileNumReverse, "連番の開始を大きい値から始め、逆算します。" & vbCrLf & _
                                                   "桁数が5の場合は、ファイル名はP99999から始まります。")
            ToolTip1.SetToolTip(chkMakeFolder, "連番ファイル出力時に、自動的にフォルダを作成します。" & vbCrLf & _
                                               "入力ファイルと同じフォルダに、出力ファイル名称テンプレートに従ったサブフォルダを自動作成します。")
            ToolTip1.SetToolTip(cmbLHA_Comp, "Lha圧縮方式を指定します。※率ではないので注意" & vbCrLf & _
                                             "0:無圧縮/2:LHA Ver2.13互換/4:LHA Ver2.6x互換/a:自動選択")
            ToolTip1.SetToolTip(cmbZIP_Comp, "Zip圧縮率を指定します。" & vbCrLf & _
                                             "0:圧縮しない/1:一番速い(圧縮率最小)/9:一番遅い(圧縮率最大)")
            ToolTip1.SetToolTip(chkZipLeterComp, "チェックすると処理の最後にZip圧縮を行います。チェックしない場合はページ画像を逐次圧縮します。")
            ToolTip1.SetToolTip(cmbKindleComp, "Kindlegenの圧縮方式を指定します。" & vbCrLf & _
                                               "0:圧縮しない/1:通常圧縮/2:Kindleハフマン圧縮")
            ToolTip1.SetToolTip(chkZipKakko, "圧縮されたファイルに'['や']'を使用している際、UNZIP32.DLLではダメ字となり解凍できないので、'?'に置き換えて処理します。")
            ToolTip1.SetToolTip(cmbArcPrio, "圧縮ファイルを開くとき、連番画像なのか青空テキストなのか判定するモードを設定します。")
            ToolTip1.SetToolTip(txtSplitPDF, "PDFやLRF、圧縮ファイルを出力するとき、指定ページ毎にファイルを分割します。")
            ToolTip1.SetToolTip(txtSplitPDFCol, "ファイル分割時の連番桁数を指定します。")
            ToolTip1.SetToolTip(txtSplitPDFBind, "ファイル分割時の連番区切り記号を指定します。")

            ' numBoundPict gets no wording of its own. Any edit to this text also changes the
            ' tooltip of the picture ratio control.
            ToolTip1.SetToolTip(numBoundText, "画像の縦横比が出力サイズと一致しない場合、指定したパーセンテージだけ縦横比を緩めます。")
            ' This copies the tooltip text of numBoundText, so it must stay after that tooltip is
            ' set.
            ToolTip1.SetToolTip(numBoundPict, ToolTip1.GetToolTip(numBoundText))
            ToolTip1.SetToolTip(numBoldLevelX, "画像をずらして合成することで、黒を強調します。")
            ToolTip1.SetToolTip(numBoldWeight, "黒を強調する際のしきい値を指定します。数値が大きいほど強調されやすくなります。" & vbCrLf & _
                                               "コミックなどのトーン部分が潰れる場合は、数値を少なめに調整してください。")
            ToolTip1.SetToolTip(chkTategaki, "テキストを縦書き配置か横書き配置か設定します。")
            ToolTip1.SetToolTip(chkTateNakaYoko, "半角文字が二つ揃った場合に、疑似的に縦中横として再配置します。")
            ToolTip1.SetToolTip(chkTateNakaYokoNumOnly, "縦中横の対象を数字と疑問符、感嘆符のみとします。")
            ToolTip1.SetToolTip(numTateNakaHoseiX, "縦中横を配置するときの横方向補正値です。" & vbCrLf & _
                                                   "本文の文字サイズからの比率指定します。")
            ToolTip1.SetToolTip(numTateNakaHoseiY, "縦中横を配置するときの縦方向補正値です。" & vbCrLf & _
                                                   "本文の文字サイズからの比率指定します。")
            ToolTip1.SetToolTip(chkYokogumi, "文字を横組みで配置します。")
            ToolTip1.SetToolTip(numYokogumiHoseiX, "文字を横組みで配置するときの横方向補正値です。" & vbCrLf & _
                                                   "本文の文字サイズからの比率を指定します。")
            ToolTip1.SetToolTip(chkFakeTop, "指定した文字を上付きで配置します。")
            ToolTip1.SetToolTip(chkFakeBottom, "指定した文字を下付きで配置します。")
            ToolTip1.SetToolTip(chkFakeCenter, "指定した文字を天地左右中央で配置します。")
            ToolTip1.SetToolTip(txtFakeTop, "上付きで配置する文字を指定します。")
            ToolTip1.SetToolTip(txtFakeBottom, "下付きで配置する文字を指定します。")
            ToolTip1.SetToolTip(txtFakeCenter, "天地左右中央で配置する文字を指定します。")
            ToolTip1.SetToolTip(chkGaijiMemo, "外字定義ファイルに見つからなかった外字をコメント化して欄外に表示します。")

            ' Only the X text is written out here. The Replace in the next statement turns every 横
            ' into 縦, so any 横 added to this wording will also show up as 縦 in the Y tooltip.
            ToolTip1.SetToolTip(numRubiHoseiX, "ルビを配置するときの横方向補正値です。" & vbCrLf & _
                                               "本文の文字サイズの比率を指定します。")
            ' The Y tooltip is made from the X tooltip by replacing 横 with 縦. It must stay after
            ' the X tooltip is set.
            ToolTip1.SetToolTip(numRubiHoseiY, ToolTip1.GetToolTip(numRubiHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numRubiHoseiF1, "ルビを配置するときの文字間圧縮補正値です。指定した親字１文字のサイズを基準に、ルビ間を圧縮します。" & vbCrLf & _
                                                "値が大きいほどルビ間が圧縮されます。")
            ToolTip1.SetToolTip(numRubiHoseiF2, "ルビを配置するときの文字間圧縮補正値ですが、親字のほうをサイズ合わせをする場合の補正値となります。指定した値でルビ間を圧縮します。" & vbCrLf & _
                                                "値が大きいほどルビ間が圧縮されます。")
            ToolTip1.SetToolTip(chkRubiOyasage, "ルビが親字より長い場合、親字のほうをルビに合わせて再配置します。")
            ' This text holds 横 only once. After the replacement, the Y tooltip differs from it in
            ' that single character.
            ToolTip1.SetToolTip(numBuretteHoseiX, "傍点を配置するときの横方向補正値です。本文の文字サイズの比率を指定します。" & vbCrLf & _
                                                  "なお、この値は小書きや返り点などの文字サイズ比率も兼ねています。")
            ' This is built from the numBuretteHoseiX text in the same way, so the order matters
            ' here too.
            ToolTip1.SetToolTip(numBuretteHoseiY, ToolTip1.GetToolTip(numBuretteHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numBuretteHoseiF, "本文文字サイズを基準とした、傍点の文字サイズを設定します。" & vbCrLf & _
                                                  "本文の文字サイズの比率を指定します。")
            ToolTip1.SetToolTip(numBoderHoseiX, "傍線を配置するときの横方向補正値です。" & vbCrLf & _
                                                "本文の文字サイズの比率を指定します。")
            ToolTip1.SetToolTip(chkMemoDelete, "解説文を削除して、扉ページを作成します。")

            ToolTip1.SetToolTip(chkOutline, "章タイトルを抽出して目次を作成します。")
            ToolTip1.SetToolTip(cmbOutlineMode, "章タイトルの抽出モードを指定します。" & vbCrLf & _
                                                "段下げ：指定文字段下げされた行を章タイトルを抽出します。" & vbCrLf & _
                                                "章番号：数字を元に章タイトルを抽出します。" & vbCrLf & _
                                                "両方：章番号で抽出を行い、さらに段下げで抽出を行います。")
            ToolTip1.SetToolTip(numOutline, "指定した文字数下げられた行を、章タイトル抽出の基準とします。")
            ToolTip1.SetToolTip(numOutlineLimit, "章タイトル抽出の対象から、更に指定文字下げされられた行を除外します。")
            ToolTip1.SetToolTip(numOutlineNum, "章番号を抽出するとき、その番号の単語「二十二」といった文字列の文字数の制限を指定します。")

            ToolTip1.SetToolTip(chkAozoraTag, "青空文庫のタグを処理するかどうか設定します。")
            ToolTip1.SetToolTip(chkAccentTag, "亀甲括弧「〔〕」で囲まれた英字を、アクセント記号付きのアルファベットに変換するかどうか設定します。")
            ToolTip1.SetToolTip(chkKigouAntiTate, "縦書きにすると記号が横倒しになってしまうフォントを補正します。")
            ToolTip1.SetToolTip(chkGaijiTateOff, "チェックすると外字の縦書き属性を無視します。")
            ToolTip1.SetToolTip(chkRubiFont, "ルビフォントをユーザー設定可能にします。")
            ToolTip1.SetToolTip(chkBoldFont, "太字フォントをユーザー設定可能にします。PDF仮想プリンタを使用すると太字は画像に変わってしまうので、フォントを指定することで回避することができます。")
            ToolTip1.SetToolTip(chkAntiGona, "テキストを明朝とゴシックの混在で表示します。この機能を使用すると太字とイタリックが使用できなくなります。")
            ToolTip1.SetToolTip(chkFigureTop, "最初に見つかった挿絵を先頭ページへ移動するかどうか設定します。")
            ToolTip1.SetToolTip(chkInnerFigure, "挿絵をページ内に配置するかどうか設定します。")
            ToolTip1.SetToolTip(chkFigNewPage, "挿絵があるタイミングで改ページを行います。")
            ToolTip1.SetToolTip(cmbTextHint, "テキストを表示するときのアンチエイリアス方式を設定します。")

            ToolTip1.SetToolTip(chkOdorijiImage, "くの字点と二の字点を内部画像イメージに置き換えます。")
            ToolTip1.SetToolTip(chkFakeHankaku, "「女＋嗇」などの形式の場合のみ、外字定義ファイルに存在しない外字を合成表示します。")
            ToolTip1.SetToolTip(chkOdorijiImage, "踊り字や変体仮名、疑問符感嘆符などの一部文字を、内部画像イメージで置き換えて表示します。")
            ToolTip1.SetToolTip(numTextZoom, "ｎ段階大きな文字タグを使用する際の係数を指定します。0を指定すると文字サイズは変更されません。")
            ToolTip1.SetToolTip(txtFileTemplate, "出力ファイル名の命名規則を設定します。")

            ToolTip1.SetToolTip(chkBrokenLine, "句点がない位置で改行を行っている場合に、改行を無視します。整形されたテキストを入力するとき、見やすくします。")
            ToolTip1.SetToolTip(numBrokenLine, "改行無視をする場合の、判定基準となる文字数を指定します。この文字数以内の行は改行を無視しません。")

            ToolTip1.SetToolTip(chkErraticText, "小説本文のトリミング時の余白の偏りを補正します。元画像が偏っている場合、その偏りを再現して配置します。")
            ToolTip1.SetToolTip(chkErraticPict, "コミック・挿絵のトリミング時の余白の偏りを補正します。元画像が偏っている場合、その偏りを再現して配置します。")
            ToolTip1.SetToolTip(chkTriHosei, "傾き補正のみ行う場合、上下左右に三角状の領域が生じます。チェックするとこの三角状の領域を削除します。")

            ToolTip1.SetToolTip(chkPreScaleDown, "画像読み込み時に事前リサイズすることで、ページ補正の高速化とメモリ節約を行います。")
            ToolTip1.SetToolTip(numPreScaleDownSize, "事前リサイズの画像サイズを規定します。設定値より大きな画像をリサイズします。")
            ToolTip1.SetToolTip(numOutputImages, "出力イメージを確認する際の最大ページ数を指定します。")

            ToolTip1.SetToolTip(chkNombreTrans, "ノンブル領域の画像を画像下部に再配置します。")
            ToolTip1.SetToolTip(cmdNombrePos, "転送するノンブルの位置を設定します。")
            ToolTip1.SetToolTip(chkNombreYohaku, "ノンブルと本文が重ならないように余白調整します。")

            ToolTip1.SetToolTip(cmbPdfScansnap, "PDFファイル読み込み時のアクセス方法を設定します。" & vbCrLf & _
                                                "なお、どんなPDFでも読めるわけではありませんので、その場合はAcrobatなどで画像書き出ししたものを使用して下さい。")
            ToolTip1.SetToolTip(chkPdfGray, "PDFのモノクロページは縦横サイズが大きいので、グレースケール化して縦横サイズを減らし、高速化します。")
            ToolTip1.SetToolTip(chkPdfRotate, "Acrobatで設定したページの回転を再現して表示します。")

            ToolTip1.SetToolTip(chkAutoFigure, "「小説のみ」や「小説優先」で解析したとき、挿絵ページやコミックとして判断されたページを、自動的に「挿絵」をチェックした扱いで処理します。")
            ToolTip1.SetToolTip(chkUnTrimPict, "チェックすると、挿絵ページの余白除去をしません。")

            ToolTip1.SetToolTip(chkePubReverse, "ePubとMobi出力するときに、ページを逆順にすることで、海外製ビューアでのページめくり方向を擬似的に一致させます。")
            ToolTip1.SetToolTip(chkKepubEpub, "ePub出力時に拡張子を.kepub.epubとします。")

            ToolTip1.SetToolTip(chkKindleFixed, "チェックするとKindleのMobi出力時に全画面用のMetaタグを追記します。なお、ページサイズは 599x798 に設定して下さい。")
            ToolTip1.SetToolTip(chkKindleCorner, "チェックすると、ページの四隅に小さなドットを表示して、Kindleの自動余白除去をキャンセルする働きをします。")
            ToolTip1.SetToolTip(chkKindleMange, "チェックすると、連番ファイル出力時に自動でフォルダ名と.Mangaファイルを生成して、Kindleで漫画フォルダ表示させます。")
            ToolTip1.SetToolTip(cmbComicHedderTrim, "コミック上部のヘッダ(章タイトルなど)を除去します。")
            ToolTip1.SetToolTip(cmbComicNombreTrim, "コミック下部のノンブルを除去します。")

            ToolTip1.SetToolTip(chkTextBold, "テキストフォントに太字属性を強制的に付けます。" & vbCrLf & _
                                             "但し、PDF直接出力すると太字属性は無視されます。また、PDF仮想プリンタで印刷したときは、その文字は画像に変わります。")
            ' SetToolTip replaces any earlier text for the same control, so this text is the one
            ' chkRubiFont shows. The same holds for chkBoldFont and chkAntiGona below, and for
            ' chkOdorijiImage at its second assignment.
            ToolTip1.SetToolTip(chkRubiFont, "チェックするとルビに使用するフォントを変更できるようになります。" & vbCrLf & _
                                             "チェックしない場合はテキストフォントと同じフォントが使用されます。")
            ToolTip1.SetToolTip(chkBoldFont, "チェックすると太字に使用するフォントを変更できるようになります。" & vbCrLf & _
                                             "チェックしない場合はテキストフォントと同じフォントに太字属性を付けたものが使用されます。")

            ToolTip1.SetToolTip(chkAntiGona, "チェックするとテキストをアンチゴナントで表示します。" & vbCrLf & _
                                             "アンチゴナとは、漢字をゴシック、平仮名を明朝で表現する、主にコミックのセリフで使われる表現です。")
            ToolTip1.SetToolTip(chkMulticore, "チェックすると画像処理をマルチコアで実行します。なお、環境により問題がある場合は、このチェックを外すより先に処理ページ数を1で試してみて下さい。" & vbCrLf & _
                                              "このオプションは1ページの画像を処理する際のマルチコア指定で、処理ページ数と直接は関係ありません。")
            ToolTip1.SetToolTip(numMultiGuiCount, "出力時に並列で実行するページ数を指定します。コア数とは無関係です。" & vbCrLf & _
                                                  "環境によっては処理が遅くなったり、ページ順が入れ替わったり、エラーが発生することがあります。そのときは値を1にして下さい。")
            ' cmbFakeColor_Text copies this exact text, line break included, so both fake-color
            ' combos show the same help.
            ToolTip1.SetToolTip(cmbFakeColor_Pict, "画像をグレースケール化してから、明度に従ってカラーテーブルを与えることで疑似カラー化します。" & vbCrLf & _
                                                   "この機能をPDFで使用する場合は、Jpegを選択しないと画像データが大きくなりすぎる場合があります。")
            ' This shares the picture tooltip and must follow it.
            ToolTip1.SetToolTip(cmbFakeColor_Text, ToolTip1.GetToolTip(cmbFakeColor_Pict))

            ToolTip1.SetToolTip(numRetryCount, "外部アクセスでエラーが発生した場合のリトライ回数を設定します。")
            ToolTip1.SetToolTip(numRetryWait, "外部アクセスをリトライする場合の待ち時間秒数を設定します。")

            ToolTip1.SetToolTip(chkCbz, "使用頻度の低いLha出力の代わりに、CBZ(ComicBookZip)出力を表示します。")
            ToolTip1.SetToolTip(chkWIC, "WICを使用してJpegとPNGの8ビット画像をグレースケールとして保存します。それ以下の色深度はインデックスカラーとなります。")
            ToolTip1.SetToolTip(chkRGBW, "ピクセルをRGBWフィルタ付きE-Ink様に分割します。実験機能なので現行の端末では意味がありません。")

            ' This is the last tooltip set only in Japanese mode. Everything after End If runs in
            ' both modes.
            ToolTip1.SetToolTip(chkIEDrop, "IE9からリンクをドラッグ＆ドロップしようとするとIEがブロックするようになったので、チェックするとドロップした瞬間にリンクURLを取得して処理するようになります。")
        End If

        ' From here on the method copies stored values into controls. It writes back to the owner
        ' in only two places: the sort-direction reset below, and the two tab indices after the
        ' dialog closes. Each assignment to Checked, Text or SelectedIndex raises that control's
        ' change event when the value differs, so event handlers can run while the form is still
        ' being filled.
        chkMulticore.Checked = g.bIsMultiCore
        g.SetNumericValue(numMultiGuiCount, g.iMultiGuiCount)
        g.SetNumericValue(numMultiBatchCount, g.iMultiBatchCount)
        chkWIC.Checked = g.WIC
        ' Unlike chkWIC just above, which reads g, this flag is read from the owner form.
        chkRGBW.Checked = objOwner.bRGBW

        '-------------------------------------------------------------------------------
        '青空テキストコンバータ設定
        chkEncording.Checked = Not (objOwner.Aozora.bAutoEncording)
        ' The encoding list can be used only when automatic detection is off. The checkbox holds
        ' the inverse of the auto flag.
        cmbEncording.Enabled = chkEncording.Checked
        ' The list is cleared first, so calling ShowDlg again on the same form instance does not
        ' append a second copy of every encoding name.
        cmbEncording.Items.Clear()
        ' The list holds every encoding name the runtime reports, so its contents depend on the
        ' machine.
        For Each EncodingInfo As System.Text.EncodingInfo In System.Text.Encoding.GetEncodings()
            ' EncodingInfo.Name gives the registered web name, such as utf-8. The stored Encording
            ' string must use that form to match an item.
            cmbEncording.Items.Add(EncodingInfo.Name)
        Next
        ' Any exception while setting the stored encoding is ignored, so the dialog still opens.
        Try
            ' The list was filled just above, so when the stored name equals one of the listed
            ' names, setting Text selects that item.
            cmbEncording.Text = objOwner.Aozora.Encording
        Catch ex As Exception
        End Try

        '-------------------------------------------------------------------------------
        '一般
        pdfiTextFontList(0) = objOwner.PdfiText_TextFont
        ' Slots 0 to 3 of pdfiTextFontList receive the text, ruby, bold and gothic font names, in
        ' that order. The array must have at least four elements, or these assignments throw
        ' IndexOutOfRangeException.
        pdfiTextFontList(1) = objOwner.PdfiText_RubyFont
        pdfiTextFontList(2) = objOwner.PdfiText_BoldFont
        pdfiTextFontList(3) = objOwner.PdfiText_GothicFont

        ' The combo items must be in the same order as the numeric values of frmMain.eSortMode,
        ' because the enum value is used directly as the index.
        cmbSortMode.SelectedIndex = CInt(objOwner.DefaultSortMode)
        ' The path-and-file sort is always ascending. This line resets the stored flag on the
        ' owner itself, not just the checkbox, even if the dialog is later cancelled.
        If objOwner.DefaultSortMode = frmMain.eSortMode.PATH_FILE Then objOwner.DefaultSortDescending = False
        ' This is read after the reset above, so for PATH_FILE the box is always unchecked. For
        ' example, a stored PATH_FILE mode with the descending flag True leaves the owner flag
        ' False and the box clear.
        chkSortDesc.Checked = objOwner.DefaultSortDescending

        '-------------------------------------------------------------------------------
        'ページ解析
        cmbAnaLevel.SelectedIndex = objOwner.intAnaLevel
        ' The analysis level just above is used directly as the combo position, with no range
        ' check.
        chkAutoAnaPrio.Checked = objOwner.bAutoAnaPrio

        ' Every combo position in this method is set from a stored integer like this.
        ' ComboBox.SelectedIndex throws ArgumentOutOfRangeException for a value below -1 or at or
        ' past the item count. None of these combo assignments sits inside a Try, so a bad stored
        ' value stops ShowDlg before the dialog appears.
        cmbNovelモノクロ評価CH.SelectedIndex = objOwner.AnaNovel_NOVEL_モノクロ評価CH
        g.SetNumericValue(txtNovel初期仮定文字幅, objOwner.AnaNovel_NOVEL_初期仮定文字幅)
        g.SetNumericValue(txtNovel傾き補正下限, objOwner.AnaNovel_NOVEL_傾き補正下限)
        g.SetNumericValue(txtNovel傾き補正上限, objOwner.AnaNovel_NOVEL_傾き補正上限)
        g.SetNumericValue(txt上下グループ融合割合, objOwner.AnaNovel_NOVEL_暫定_上下グループ融合割合)
        chk一文字行グループ削除.Checked = objOwner.AnaNovel_NOVEL_暫定_一文字行グループ削除

        '-------------------------------------------------------------------------------
        'Comic
        chkNombreTrans.Checked = objOwner.bNombreTrans
        ' cmdNombrePos is assigned SelectedIndex, so it is a list control despite its prefix. Its
        ' position comes straight from intNombrePos.
        cmdNombrePos.SelectedIndex = objOwner.intNombrePos
        chkNombreYohaku.Checked = objOwner.bNombreYohaku

        chkAutoFigure.Checked = objOwner.bAutoFigure

        cmbComic傾き補正基準.SelectedIndex = objOwner.AnaComic_COMIC_傾き補正基準
        cmbComicのど基準.SelectedIndex = objOwner.AnaComic_COMIC_のど基準
        cmbComicモノクロ評価CH.SelectedIndex = objOwner.AnaComic_COMIC_モノクロ評価CH
        g.SetNumericValue(txtComic傾き補正下限, objOwner.AnaComic_COMIC_傾き補正下限)
        g.SetNumericValue(txtComic傾き補正上限, objOwner.AnaComic_COMIC_傾き補正上限)
        ' Though prefixed cmb, these two controls take a Boolean through Checked, so each holds a
        ' single on/off value.
        cmbComicHedderTrim.Checked = objOwner.AnaComic_COMIC_HedderTrim
        cmbComicNombreTrim.Checked = objOwner.AnaComic_COMIC_NombreTrim


        '-------------------------------------------------------------------------------
        chkErraticText.Checked = objOwner.bErraticText
        chkErraticPict.Checked = objOwner.bErraticPict
        chkTriHosei.Checked = objOwner.bTriHosei

        chkPreScaleDown.Checked = objOwner.bPreScaleDown
        ' The size is loaded even when pre-scaling is off, so the control always carries the
        ' stored number.
        g.SetNumericValue(numPreScaleDownSize, objOwner.PreScaleDownSize)

        g.SetNumericValue(txtBWLevel, objOwner.intBWLevel)
        g.SetNumericValue(txtInvelid, objOwner.intInvelid)
        g.SetNumericValue(txtInflate, objOwner.intInflate)
        g.SetNumericValue(txtDust, objOwner.intDust)
        g.SetNumericValue(txtLimit, objOwner.intLimit)

        ' The pixel limit is loaded whatever bLimitPix holds, just as txtLimit was. Both limit
        ' controls always carry their stored numbers, while the radio pair below shows which mode
        ' is chosen.
        g.SetNumericValue(txtLimitPix, objOwner.intLimitPix)
        ' The two radio buttons always get opposite values, so exactly one is checked.
        radLimit.Checked = Not (objOwner.bLimitPix)
        radLimitPix.Checked = objOwner.bLimitPix
        chkTopReverse.Checked = objOwner.bTopReverse

        ' Each stored color becomes the button's BackColor, so the button itself is the color
        ' swatch the user sees.
        btnForeColor.BackColor = objOwner.colForeColor
        btnBackColor.BackColor = objOwner.colBackColor

        '-------------------------------------------------------------------------------
        chkIsColor.Checked = objOwner.bIsColor
        g.SetNumericValue(numColorLimit, objOwner.intColorLimit)
        g.SetNumericValue(numColorCheckLevel, objOwner.intColorCheckLevel)
        chkFigCompulsion.Checked = objOwner.bIsFigCompulsion
        chkIsPDFColor.Checked = objOwner.bIsPDFColor

        '-------------------------------------------------------------------------------
        '文書属性
        txtFigFilenameChar.Text = objOwner.FigFilenameChar

        chkGetAuthor.Checked = objOwner.bGetAuthor
        ' The combo shows the start and end bracket joined together. For example, "「" and "」"
        ' become "「」".
        cmbGetAuthor.Text = objOwner.strGetAuthorS + objOwner.strGetAuthorE
        chkTrimKakko.Checked = objOwner.bTrimKakko
        chkVolume.Checked = objOwner.bVolume
        chkChangeTitle.Checked = objOwner.bChangeTitle

        chkAozoraTitle.Checked = objOwner.bAozoraTitle

        chkGetMokuji.Checked = objOwner.bGetMokuji
        ' The contents-bracket pair is joined the same way as the author pair. For example, 【 and
        ' 】 show as 【】.
        cmbGetMokuji.Text = objOwner.strGetMokujiS + objOwner.strGetMokujiE
        cmbInitial.SelectedIndex = objOwner.intInitial

        chkDocTitleReading.Checked = objOwner.bDocTitleReading
        chkDocAuthorReading.Checked = objOwner.bDocAuthorReading

        txtFileTemplate.Text = objOwner.DOC_FileTemplate

        chkAutoRoma.Checked = objOwner.bAutoRoma
        chkAutoYomi.Checked = objOwner.bAutoYomi
        chkOutlineRoma.Checked = objOwner.bOutlineRoma

        ' This maps the parser enum to combo positions: MeCab is 1, YahooApi is 2 and YahooRuby is
        ' 3. Any other value, including the default, selects 0.
        Select Case objOwner.intYomiParse
            Case frmMain.eParse.MeCab
                cmbParse.SelectedIndex = 1
            Case frmMain.eParse.YahooApi
                cmbParse.SelectedIndex = 2
            Case frmMain.eParse.YahooRuby
                cmbParse.SelectedIndex = 3
            Case Else
                cmbParse.SelectedIndex = 0
        End Select

        chkWakati.Checked = objOwner.bYomiWakati

        chkFileNum.Checked = objOwner.bFileNum
        txtFileTop.Text = objOwner.strFileTop
        g.SetNumericValue(numFileNum, objOwner.intFileNum)
        chkFileNumReverse.Checked = objOwner.bFileNumReverse
        chkMakeFolder.Checked = objOwner.bMakeFolder

        chkInputSubFolder.Checked = objOwner.bInputSubfolder

        '-------------------------------------------------------------------------------
        '画像出力設定
        cmbFakeColor_Text.SelectedIndex = objOwner.intFakeColor_text
        cmbFakeColor_Pict.SelectedIndex = objOwner.intFakeColor_Pict
        ' The processing-mode positions follow the same rule as the fake-color positions: the
        ' stored integer is the combo index.
        cmbFakeColor_Mode_Text.SelectedIndex = objOwner.intFakeColor_Proc_text
        cmbFakeColor_Mode_Pict.SelectedIndex = objOwner.intFakeColor_Proc_Pict

        ' The MIME types are set through Text rather than SelectedIndex. The stored string is
        ' matched against the items by text, not by position.
        cmbMimeText.Text = objOwner.strDOC_Mime_text
        cmbMimePict.Text = objOwner.strDOC_Mime_Pict

        g.SetNumericValue(txtQualityText, objOwner.intDOC_Quality_text)
        g.SetNumericValue(txtQualityPict, objOwner.intDOC_Quality_Pict)

        ' Only 8, 4, 3, 2 and 1 get their own text. Every other depth, including 24 and 0, is
        ' shown as "24bit". The same mapping is used for pictures below.
        Select Case objOwner.intDOC_Depth_text
            Case 8
                cmbDepthText.Text = "8bit"
            Case 4
                cmbDepthText.Text = "4bit"
            Case 3
                cmbDepthText.Text = "3bit"
            Case 2
                cmbDepthText.Text = "2bit"
            Case 1
                cmbDepthText.Text = "1bit"
            Case Else
                cmbDepthText.Text = "24bit"
        End Select
        ' Picture depth uses the same mapping as text depth. A stored 4 shows 4bit, while a stored
        ' 16 falls to Case Else and shows 24bit.
        Select Case objOwner.intDOC_Depth_Pict
            Case 8
                cmbDepthPict.Text = "8bit"
            Case 4
                cmbDepthPict.Text = "4bit"
            Case 3
                cmbDepthPict.Text = "3bit"
            Case 2
                cmbDepthPict.Text = "2bit"
            Case 1
                cmbDepthPict.Text = "1bit"
            Case Else
                cmbDepthPict.Text = "24bit"
        End Select

        ' The dither and gray modes are stored as combo positions and follow the same range rule
        ' as the other SelectedIndex assignments.
        cmbDitherText.SelectedIndex = objOwner.intDOC_Dither_text
        cmbDitherPict.SelectedIndex = objOwner.intDOC_Dither_Pict
        cmbGrayText.SelectedIndex = objOwner.intDOC_GrayMode_text
        cmbGrayPict.SelectedIndex = objOwner.intDOC_GrayMode_pict

        cmbInterpolationMode.SelectedIndex = objOwner.intInterpolationMode
        cmbInterpolationModePreview.SelectedIndex = objOwner.intInterpolationModePreview
        g.SetNumericValue(numPrevCount, objOwner.intPrevCount)
        g.SetNumericValue(numOutputImages, objOwner.OutputImages)

        ' DOC_Level_text is read through its Black, Gray and White members, which fill the Min,
        ' Half and Max controls in that order. The picture levels below use the same pairing.
        g.SetNumericValue(numLevelMinText, objOwner.DOC_Level_text.Black)
        g.SetNumericValue(numLevelHalfText, objOwner.DOC_Level_text.Gray)
        g.SetNumericValue(numLevelMaxText, objOwner.DOC_Level_text.White)
        g.SetNumericValue(numLevelMinPict, objOwner.DOC_Level_pict.Black)
        g.SetNumericValue(numLevelHalfPict, objOwner.DOC_Level_pict.Gray)
        g.SetNumericValue(numLevelMaxPict, objOwner.DOC_Level_pict.White)

        ' The bound ratio is stored as a fraction and shown as a percentage. For example, a stored
        ' 0.05 is shown as 5.
        g.SetNumericValue(numBoundText, objOwner.sngDOC_Bound_text * 100)
        ' The picture ratio is scaled the same way. A stored 0.125 appears as 12.5.
        g.SetNumericValue(numBoundPict, objOwner.sngDOC_Bound_pict * 100)

        ' All three bold-emphasis controls read _text fields of the owner. No picture counterpart
        ' is loaded here.
        g.SetNumericValue(numBoldLevelX, objOwner.intDOC_BoldLevelX_text)
        g.SetNumericValue(numBoldLevelY, objOwner.intDOC_BoldLevelY_text)
        g.SetNumericValue(numBoldWeight, objOwner.intDOC_BoldWeight_text)

        chkUnTrimPict.Checked = objOwner.DOC_Figure_UnTrim

        g.SetNumericValue(numHalfOffset1S, objOwner.sngHalfOffset1S)
        g.SetNumericValue(numHalfOffset1E, objOwner.sngHalfOffset1E)
        g.SetNumericValue(numHalfOffset2S, objOwner.sngHalfOffset2S)
        g.SetNumericValue(numHalfOffset2E, objOwner.sngHalfOffset2E)

        ' Index 0 is always the custom entry. Each PlateList entry follows it in order, so the
        ' stored index 1 means the first PlateList entry.
        With cmbSelectPlate
            With .Items
                .Clear()
                If g.EN Then
                    .Add("Custom")
                Else
                    .Add("カスタム")
                End If
                For Each work As String In objOwner.PlateList
                    ' Only the text before the first comma is shown. An entry without a comma is
                    ' shown whole. For example, a hypothetical entry "A5,148,210" adds "A5".
                    Dim ary() As String = work.Split(",")
                    ' String.Split always returns at least one element, so ary(0) exists even for
                    ' an empty entry, which then adds an empty item. A Nothing entry would throw
                    ' instead.
                    .Add(ary(0))
                Next
            End With
            ' A stored index below 0, or one past the last item, falls back to the custom entry
            ' instead of throwing.
            If objOwner.intSelectPlate < 0 Or _
               objOwner.intSelectPlate >= .Items.Count Then
                .SelectedIndex = 0
            Else
                ' With three PlateList entries the combo holds four items. Stored values 0 to 3
                ' are used as they are, while 4 or -1 falls back to 0 above.
                .SelectedIndex = objOwner.intSelectPlate
            End If
        End With

        ' These width and height values are loaded separately from the plate choice above. They
        ' keep their stored numbers even when a named plate is selected.
        g.SetNumericValue(numShakenWidth, objOwner.sngShakenWidth)
        g.SetNumericValue(numPlateWidth, objOwner.sngPlateWidth)
        g.SetNumericValue(numPlateHeight, objOwner.sngPlateHeight)

        g.SetNumericValue(numHalfAdmissible, objOwner.sngHalfAdmissible)

        '-------------------------------------------------------------------------------
        '青空テキストコンバータ設定
        g.SetNumericValue(numKumiHan, objOwner.Aozora.DanGumi)
        ' These flags come from objOwner.Aozora, not from the owner's own fields.
        chkAozoraTag.Checked = objOwner.Aozora.Text_AozoraTag
        chkAccentTag.Checked = objOwner.Aozora.Text_AccentTag
        chkEraseHTMLTag.Checked = objOwner.Aozora.Text_EraseHTMLTag
        chkImageHTMLTag.Checked = objOwner.Aozora.Text_ImageHTMLTag
        chkFigureTop.Checked = objOwner.Aozora.Text_AozoraFigure
        chkInnerFigure.Checked = objOwner.Aozora.Text_InnerFigure
        chkFigNewPage.Checked = objOwner.Aozora.Text_FigNewPage
        chkKigouAntiTate.Checked = objOwner.Aozora.Text_KigouAntiTate
        chkGaijiTateOff.Checked = objOwner.Aozora.Text_GaijiTateOff

        cmbTextHint.SelectedIndex = objOwner.intTextAntiAliasHint

        ' The stored factor is 1-based and the combo index is 0-based. A stored 1 selects index 0,
        ' and 3 selects index 2. A stored 0 gives -1, which leaves the combo with no selection.
        ' Anything below 0 throws.
        cmbHDFact.SelectedIndex = objOwner.Aozora.Text_AozoraHDFact - 1
        g.SetNumericValue(numTextZoom, objOwner.Aozora.MojiZoom)
        g.SetNumericValue(numTextFontSize, objOwner.Aozora.MojiFontSize)
        ' This must come after numTextFontSize is set, because the preview font takes its size
        ' from that control.
        pnlTextHint.Font = New Font(objOwner.Aozora.MojiFontName, numTextFontSize.Value)
        chkTextBold.Checked = objOwner.Aozora.bMojiBold
        chkRubiFont.Checked = objOwner.Aozora.bRubiFont
        ' btnRubiFont is enabled from the same stored flag that checks chkRubiFont, so the button
        ' and the box always start in step.
        btnRubiFont.Enabled = objOwner.Aozora.bRubiFont
        ' The ruby size must be set before the preview font below reads numRubiFontSize.Value.
        g.SetNumericValue(numRubiFontSize, objOwner.Aozora.RubiFontSize)
        Dim fontF As Font
        If chkRubiFont.Checked Then
            fontF = New Font(pnlTextHint.Font.Name, numRubiFontSize.Value)
        Else
            fontF = New Font(pnlTextHint.Font.Name, numRubiFontSize.Value)
        End If
        ' The ruby preview reuses the family of the text preview font assigned above and changes
        ' only the size. For that reason pnlTextHint.Font must be set before this point.
        pnlRubiHint.Font = fontF
        chkBoldFont.Checked = objOwner.Aozora.bBoldFont
        ' As with the ruby button, btnBoldFont starts enabled exactly when the separate bold font
        ' is chosen.
        btnBoldFont.Enabled = objOwner.Aozora.bBoldFont
        Dim fontB As Font
        If chkBoldFont.Checked Then
            Dim fontB_s As FontStyle
            ' FontStyle starts as Regular. Bold is added only when the stored flag is set.
            If objOwner.Aozora.BoldFontBold Then fontB_s = fontB_s Or FontStyle.Bold
            ' The separate bold family is paired with the size from numTextFontSize, not with a
            ' size of its own. If the stored family is not installed, GDI+ substitutes a default
            ' family.
            fontB = New Font(objOwner.Aozora.BoldFontName, numTextFontSize.Value, fontB_s)
        Else
            Dim fontB_s As FontStyle
            ' Without a separate bold font, the preview uses the text font plus Bold. It keeps
            ' that font's size, unit and character set.
            fontB_s = pnlTextHint.Font.Style Or FontStyle.Bold
            fontB = New Font(pnlTextHint.Font.Name, pnlTextHint.Font.Size, fontB_s, pnlTextHint.Font.Unit, pnlTextHint.Font.GdiCharSet)
        End If
        ' Whichever branch ran, pnlBoldHint now holds a bold or regular font built from the stored
        ' settings. Its tooltip is set from this font further down.
        pnlBoldHint.Font = fontB
        '//GRA専用/////////////////////////////////////////////////
        Dim fontG As Font
        Dim fontG_s As FontStyle
        ' The Gothic preview uses the text font size but its own family and bold flag.
        If objOwner.Aozora.GothicFontBold Then
            fontG_s = fontG_s Or FontStyle.Bold
        End If
        ' For example, a stored GothicFontBold of True with a text size of 12 gives a 12-point
        ' bold preview in the stored gothic family.
        fontG = New Font(objOwner.Aozora.GothicFontName, numTextFontSize.Value, fontG_s)
        pnlGothicHint.Font = fontG
        '////////////////////////////////////////////////////////////
        '不具合FIX(2006/10/17)
        chkAntiGona.Checked = objOwner.Aozora.bAntiGona
        '////////////////////////////////////////////////////////////
        ToolTip1.SetToolTip(pnlTextHint, pnlTextHint.Font.Name)
        ToolTip1.SetToolTip(pnlRubiHint, pnlRubiHint.Font.Name)
        ToolTip1.SetToolTip(pnlBoldHint, pnlBoldHint.Font.Name)
        ToolTip1.SetToolTip(pnlGothicHint, pnlGothicHint.Font.Name)

        chkBrokenLine.Checked = objOwner.Aozora.Text_BrokenLine
        ' The line count is loaded even when the broken-line option is off.
        g.SetNumericValue(numBrokenLine, objOwner.Aozora.Text_BrokenLineCount)

        chkTategaki.Checked = objOwner.Aozora.Text_Tategaki
        chkTateNakaYoko.Checked = objOwner.Aozora.Text_TateNakaYoko
        chkTateNakaYokoNumOnly.Checked = objOwner.Aozora.Text_TateNakaYoko_NumOnly
        ' The two TateNaka correction values are loaded whatever chkTateNakaYoko holds.
        g.SetNumericValue(numTateNakaHoseiX, objOwner.Aozora.Text_TateNakaHoseiX)
        g.SetNumericValue(numTateNakaHoseiY, objOwner.Aozora.Text_TateNakaHoseiY)
        chkYokogumi.Checked = objOwner.Aozora.Text_YokoGumi
        g.SetNumericValue(numYokogumiHoseiX, objOwner.Aozora.Text_YokoGumiHoseiX)
        chkFakeTop.Checked = objOwner.Aozora.Text_FakeTop
        txtFakeTop.Text = objOwner.Aozora.Text_FakeTop_Text
        chkFakeBottom.Checked = objOwner.Aozora.Text_FakeBottom
        txtFakeBottom.Text = objOwner.Aozora.Text_FakeBottom_Text
        chkFakeCenter.Checked = objOwner.Aozora.Text_FakeCenter
        txtFakeCenter.Text = objOwner.Aozora.Text_FakeCenter_Text

        g.SetNumericValue(txtYohakuU, objOwner.Aozora.Text_YohakuU)
        g.SetNumericValue(txtYohakuD, objOwner.Aozora.Text_YohakuD)
        g.SetNumericValue(txtYohakuL, objOwner.Aozora.Text_YohakuL)
        g.SetNumericValue(txtYohakuR, objOwner.Aozora.Text_YohakuR)

        chkAozoraHeadder.Checked = objOwner.Aozora.Text_AozoraHeadder
        txtAozoraHeadder.Text = objOwner.Aozora.Text_AozoraHeadderText
        g.SetNumericValue(numAozoraHeadderSize, objOwner.Aozora.Text_AozoraHeadderSize)

        g.SetNumericValue(numSkipWidth, objOwner.Aozora.Text_SkipWidth)
        g.SetNumericValue(numSkipHeight, objOwner.Aozora.Text_SkipHeight)
        ' chkGaijiMemo reads the owner's own bGaijiMemo, not a field of objOwner.Aozora, even
        ' though it sits among the converter settings.
        chkGaijiMemo.Checked = objOwner.bGaijiMemo

        g.SetNumericValue(numRubiHoseiX, objOwner.Aozora.Text_RubiHoseiX)
        g.SetNumericValue(numRubiHoseiY, objOwner.Aozora.Text_RubiHoseiY)
        g.SetNumericValue(numRubiHoseiF1, objOwner.Aozora.Text_RubiHoseiF1)
        g.SetNumericValue(numRubiHoseiF2, objOwner.Aozora.Text_RubiHoseiF2)
        chkRubiOyasage.Checked = objOwner.Aozora.Text_RubiOyasage

        g.SetNumericValue(numBuretteHoseiX, objOwner.Aozora.Text_BuretteHoseiX)
        g.SetNumericValue(numBuretteHoseiY, objOwner.Aozora.Text_BuretteHoseiY)
        g.SetNumericValue(numBuretteHoseiF, objOwner.Aozora.Text_BuretteHoseiF)
        g.SetNumericValue(numBoderHoseiX, objOwner.Aozora.Text_BoderHoseiX)

        chkMemoDelete.Checked = objOwner.Aozora.Text_MemoDelete
        ' The outline settings also come from the owner's own fields rather than from
        ' objOwner.Aozora.
        chkOutline.Checked = objOwner.bAozoraOutline
        cmbOutlineMode.SelectedIndex = objOwner.intAozoraOutlineMode
        g.SetNumericValue(numOutline, objOwner.intAozoraOutlineChar)
        g.SetNumericValue(numOutlineNum, objOwner.intAozoraOutlineNum)
        chkOdorijiImage.Checked = objOwner.Aozora.Text_OdorijiImage
        chkFakeHankaku.Checked = objOwner.Aozora.Text_FakeHankaku

        ' The kinsoku texts and the settings below them are read from CAozora by name, not from
        ' the objOwner.Aozora instance used above.
        txtKinsokuA.Text = CAozora.chkA
        txtKinsokuB1.Text = CAozora.chkB1
        txtKinsokuB2.Text = CAozora.chkB2
        ' The second kinsoku text box can be edited only when its checkbox is checked.
        chkKinsokuB2.Checked = CAozora.KinsokuBLevel2
        txtKinsokuB2.Enabled = chkKinsokuB2.Checked

        txtAokinRole.Text = CAozora.aokinRole
        txtAokinR.Text = CAozora.aokinR
        txtAokinRT.Text = CAozora.aokinRT

        '-------------------------------------------------------------------------------
        '青空テキストWriter設定
        chkTextAozoraTag.Checked = objOwner.TextAozora_AozoraTag
        chkTextMemoDelete.Checked = objOwner.TextAozora_MemoDelete
        ' Only 0, 1 and 2 check a radio button. Any other value leaves the radio buttons as the
        ' designer set them.
        Select Case objOwner.TextAozora_RubyMode
            Case 0
                radRubyTag.Checked = True
            Case 1
                radRubyText.Checked = True
            Case 2
                radRubyNone.Checked = True
        End Select
        chkRubyHan.Checked = objOwner.TextAozora_bRubyHan
        txtFontFace.Text = rOwner.TextAozora_FontFace
        txtFontSize.Text = objOwner.TextAozora_FontSize
        txtLineWeight.Text = objOwner.TextAozora_LineWeight
        txtMarTop.Text = objOwner.TextAozora_MarTop
        txtMarBottom.Text = objOwner.TextAozora_MarBottom
        txtMarRight.Text = objOwner.TextAozora_MarRight
        g.SetNumericValue(numBoundSize, objOwner.TextAozora_BoundSize)
        chkFigPageBreak.Checked = objOwner.TextAozora_bFigPageBreak
        ' The file limit is shown as plain text, so the text box does not check its range.
        txtFileLimit.Text = CStr(objOwner.TextAozora_FileLimit)
        g.SetNumericValue(numPreviewLine, objOwner.TextAozora_PreviewLine)

        '-------------------------------------------------------------------------------
        '圧縮設定
        chkCbz.Checked = objOwner.intLhaOrCbz > 0
        chkZipLeterComp.Checked = objOwner.bZipLaterComp

        ' The three compression choices are stored as strings and set through Text, so the combos
        ' show the stored strings as they are.
        cmbLHA_Comp.Text = objOwner.strLHA_Comp
        cmbZIP_Comp.Text = objOwner.strZIP_Comp

        chkZipKakko.Checked = objOwner.bZipKakko
        cmbKindleComp.Text = objOwner.strKindle_Comp

        '-------------------------------------------------------------------------------
        'PDFバージョン
        g.SetNumericValue(numPdfZoom, frmMain.sngPdfZoom)
        ' The PDF zoom values are read through the frmMain type name, not through objOwner. So are
        ' the PDF version, the read mode, the Python path and the fixed-layout flag further down.
        chkPdfZoomFix999.Checked = frmMain.bPdfZoomFix999
        ' If setting the stored version throws, "1.4" is shown instead.
        Try
            cmbPdfVersion.Text = frmMain.strPdfVersion
        Catch ex As Exception
            cmbPdfVersion.Text = "1.4"
        End Try

        '-------------------------------------------------------------------------------
        '分割設定
        cmbArcPrio.SelectedIndex = objOwner.intArcPrio

        g.SetNumericValue(txtSplitPDF, objOwner.intSplitDocLine)
        g.SetNumericValue(txtSplitPDFCol, objOwner.intSplitDocCol)
        txtSplitPDFBind.Text = objOwner.strSplitDocBind

        '-------------------------------------------------------------------------------
        'Kindle PDF
        chkKindleCorner.Checked = objOwner.IsKindleCorner
        g.SetNumericValue(numKindleCorner, objOwner.intKindleCorner)
        ' The corner dot color is shown as the button's background, the same swatch approach used
        ' for the fore and back colors.
        btnKindleCorner.BackColor = objOwner.KindleCorner
        chkKindleMange.Checked = objOwner.bKindleManga

        '-------------------------------------------------------------------------------
        txtPythonPath.Text = frmMain.PythonPath

        '-------------------------------------------------------------------------------
        'ePub設定
        chkePubReverse.Checked = objOwner.bEPubReverse
        chkKepubEpub.Checked = objOwner.bKepubEpub

        chkKindleFixed.Checked = frmMain.bKindleFixed

        '-------------------------------------------------------------------------------
        'Aozora Card
        chkAozoraOpen.Checked = objOwner.bAozoraOpen
        chkAozoraConv.Checked = objOwner.bAozoraConv
        chkAozoraInfo.Checked = objOwner.bAozoraInfo
        With objOwner.AozoraCard
            '一覧
            txtAuthorListUrl.Text = .TopUrl
            '通信
            chkProxy.Checked = .bProxy
            ' The proxy address, port and credentials are filled whatever bProxy holds.
            txtProxyUrl.Text = .ProxyUrl
            txtProxyPort.Text = .ProxyPort
            txtProxyId.Text = .ProxyID
            txtProxyPw.Text = .ProxyPW
            ' The retry and wait values come from the card settings object, not from the owner's
            ' own fields.
            g.SetNumericValue(numRetryCount, .RetryCount)
            g.SetNumericValue(numRetryWait, .ReteyWait)
            g.SetNumericValue(numDownloadWait, .DownloadWait)
        End With

        chkIEDrop.Checked = objOwner.bIEDrop

        'Amazon Card
        txtYahooApi.Text = objOwner.AozoraCard.YahooAPI
        ' These values also come from objOwner.AozoraCard, like the retry and wait values above.
        txtAmazonURL.Text = objOwner.AozoraCard.AmazonURL
        txtAmazonNextID.Text = objOwner.AozoraCard.AmazonNextID
        g.SetNumericValue(numAmazonNextMax, objOwner.AozoraCard.AmazonNextMax)

        '-------------------------------------------------------------------------
        '設定個別
        chkLocalSetting.Checked = Not (objOwner.bGlobalSetting)
        ' Calls the handler directly because assigning Checked raises CheckedChanged only when the
        ' value actually changes. Without this call, the controls that depend on the local setting
        ' would keep their designer state whenever the stored value matches the designer default.
        ' The handler is given Nothing as its event arguments, so it must not read them.
        chkLocalSetting_CheckedChanged(chkLocalSetting, Nothing)

        'PDF仮想プリンタガンマ
        chkGammaPict.Checked = objOwner.DOC_bGamma_pict
        ' Each gamma and sharpness value is loaded whether or not its checkbox is on.
        g.SetNumericValue(numGammaPict, objOwner.DOC_Gamma_pict)
        chkGammaText.Checked = objOwner.DOC_bGamma_text
        g.SetNumericValue(numGammaText, objOwner.DOC_Gamma_text)

        'PDF仮想プリンタシャープ
        chkSharpPict.Checked = objOwner.DOC_bSharp_pict
        g.SetNumericValue(numSharpPict, objOwner.DOC_Sharp_pict)
        chkSharpText.Checked = objOwner.DOC_bSharp_text
        g.SetNumericValue(numSharpText, objOwner.DOC_Sharp_text)

        '拡張モード
        chkAnaPrioPict.Checked = objOwner.DOC_bAnalyzePrio_Pict
        ' The enum value is used directly as the combo position, so the combo items must follow
        ' the enum's numeric order, as with the sort mode.
        cmdAnaPrioPict.SelectedIndex = CInt(objOwner.DOC_AnalyzePrio_Pict)
        chkAnaPrioText.Checked = objOwner.DOC_bAnalyzePrio_Text
        cmdAnaPrioText.SelectedIndex = CInt(objOwner.DOC_AnalyzePrio_Text)

        'PDF読み込み
        cmbPdfScansnap.SelectedIndex = CInt(IIf(frmMain.intPdfReadMode = frmMain.ePdfReadMode.iTextSharp, 1, 0))
        ' Any level above 1 is shown as the grayscale option. Levels 0 and 1 both show it
        ' unchecked.
        chkPdfGray.Checked = objOwner.PdfFaxlevel > 1
        chkPdfRotate.Checked = objOwner.PdfRotate

        '-------------------------------------------------------------------------
        '試験設定
        If objOwner.Test_bNewNovelAnalyze Then
            ' This only ever makes the group visible. When the flag is False, the group keeps
            ' whatever visibility it already had.
            grpTest.Visible = True
        End If
        chkNewNovelAnalyze.Checked = objOwner.Test_bNewNovelAnalyze

        g.SetNumericValue(numComicBoldLine, objOwner.Test_ComicBoldLine)
        ' The radio pair is opposite, and the line width can be edited only when the bold-line
        ' option is chosen.
        radComicLined.Checked = objOwner.Test_ComicLined
        radBoldLine.Checked = Not (objOwner.Test_ComicLined)
        numComicBoldLine.Enabled = Not (objOwner.Test_ComicLined)
        ' The remaining test settings are loaded even when grpTest stays hidden.
        cmbComicSelect.SelectedIndex = objOwner.Test_intComicSelect
        chkKomaSplit.Checked = objOwner.Test_KomaSplit
        chkBind4.Checked = objOwner.Test_Bind4

        '外部コンバータ
        txtExternal_FileExt.Text = CImageConv.External_FileExt
        ' The external converter settings are read through CImageConv by name, not from the owner.
        txtExternal_FileMime.Text = CImageConv.External_FileMime
        txtExternal_FileExe.Text = CImageConv.External_FileExe
        txtExternal_FileCmd.Text = CImageConv.External_FileCmd
        txtExternal_PdfExe.Text = CImageConv.External_PdfExe
        txtExternal_PdfCmd.Text = CImageConv.External_PdfCmd
        ' The comparison is an exact floating-point match. Only exactly 1.5 and 2.0 keep their
        ' text, and any other factor is shown as "1.0".
        Select Case CImageConv.External_FileFact
            Case 1.5
                cmbExternal_FileFact.Text = "1.5"
            Case 2.0
                cmbExternal_FileFact.Text = "2.0"
            Case Else
                cmbExternal_FileFact.Text = "1.0"
        End Select
        ' The PDF factor follows the same exact-match rule. For example, a stored 1.75 shows 1.0.
        Select Case CImageConv.External_PdfFact
            Case 1.5
                cmbExternal_PdfFact.Text = "1.5"
            Case 2.0
                cmbExternal_PdfFact.Text = "2.0"
            Case Else
                cmbExternal_PdfFact.Text = "1.0"
        End Select

        'コンボからテキストに転送
        SetComboText()
        ' Both calls come after every combo above holds its stored value, so whatever they read
        ' from the combos reflects the loaded settings.
        SetComboPict()

        '最後に表示していたタブを開く
        Try
            ' If the first assignment throws, the second is skipped too, and the inner tab control
            ' keeps its current page.
            TabControl1.SelectedIndex = objOwner.SelectSettingTabNum
            TabControl2.SelectedIndex = objOwner.SelectSettingAozoraTabNum
        Catch ex As Exception

        End Try

        ' bBusy is cleared only here, after every control above has been filled and just before
        ' the dialog is shown.
        bBusy = False
        ' ShowDialog blocks until the form closes. The result is True only for DialogResult.OK.
        ' Every other way of closing returns False.
        Dim result As Boolean = (Me.ShowDialog(rOwner) = Windows.Forms.DialogResult.OK)
        '表示していたタブを記憶
        objOwner.SelectSettingTabNum = TabControl1.SelectedIndex
        ' The tab positions are saved on every close, OK or not, so the next ShowDlg call reopens
        ' at the same pages through the Try above.
        objOwner.SelectSettingAozoraTabNum = TabControl2.SelectedIndex
        ' The result was fixed before the tab positions were saved, so saving them cannot change
        ' what is returned.
        Return result
    End Function

End Class
