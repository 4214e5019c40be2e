''' <summary>
''' Builds a two-chart horoscope wheel on PictureBoxHS, animates it, and adds aspect grids and a
''' text reading. Form1_Load loads the icons into tip and fills the brush, aspect-angle and reading
''' tables. It then calls Make, which asks Form2 for two dates, two longitudes and a chart mode.
''' Make fills planets through PlanetInit for the outer chart (row 0) and the inner chart (row 1),
''' sets the house cusps, runs aspect and aspect2, and renders through DrawMount. On each tick of
''' Timer1, FrameMove advances the shared time by dt, rebuilds only the outer chart and redraws it;
''' Run, Rewind and Pause change nothing but dt. The drawing and reading methods read planets as
''' Make or FrameMove last left it, so Make must run first, which Form1_Load does.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Degrees-to-radians factor (π/180). Every angle handed to CirclePnt is a degree value
    ''' multiplied by it, e.g. 90 * CNST_DR ≈ 1.5708.
    ''' </summary>
    Public CNST_DR As Double = 0.017453292519943

    ''' <summary>
    ''' Sized (1, 32) by Make. In the second index, 0 holds the house cusps in m_hs, 1–18 are the
    ''' bodies drawn on the wheel, and 21–32 give the longitudes where the sign icons are placed.
    ''' </summary>
    Private planets(,) As Planet
    ''' <summary>
    ''' Outer-chart date from Form2. FrameMove computes positions for this date plus time, and the
    ''' outer label prints it plus time.
    ''' </summary>
    Private dat1 As New Date(2000, 1, 1, 0, 0, 0)
    ''' <summary>
    ''' Outer-chart longitude in degrees. (longitude1 Mod 180) / 360 is used as a day fraction taken
    ''' off the date, e.g. 135 gives 0.375 day, nine hours.
    ''' </summary>
    Private longitude1 As Double
    ''' <summary>
    ''' Inner-chart date; unlike dat1 it is never moved by the animation.
    ''' </summary>
    Private dat2 As New Date(2000, 1, 1, 0, 0, 0)
    ''' <summary>
    ''' Inner-chart longitude, turned into a day offset the same way as longitude1.
    ''' </summary>
    Private longitude2 As Double
    ''' <summary>
    ''' True when Form2's GetChart returns a nonzero value. It selects DrawMountSingle and the
    ''' shorter 541×960 picture box, and it makes DispText stop after the outer circle.
    ''' </summary>
    Private chart As Boolean
    ''' <summary>
    ''' Seconds added to time by every FrameMove. Run, Rewind and Pause are the only methods that
    ''' write it.
    ''' </summary>
    Private dt As Double = 0
    ''' <summary>
    ''' Seconds the outer chart has moved past dat1. Make resets it to 0; FrameMove and the outer
    ''' date label read it.
    ''' </summary>
    Private time As Double = 0
    ''' <summary>
    ''' Refers to the bitmap currently shown, set together with PictureBoxHS.Image in DrawMount.
    ''' </summary>
    Private chartBitmap As Bitmap

    '牡羊座 ＊牡牛座 ＊双子座 ＊蟹座 ＊獅子座 ＊乙女座 ＊天秤座 ＊蠍座 ＊射手座 ＊山羊座 ＊水瓶座　＊魚座 
    '太陽 ＊月 ＊水星 ＊金星 ＊火星 ＊木星 ＊土星 ＊天王星 ＊海王星　＊冥王星 ＊セレス ＊パラス ＊ジュノー　＊ベスタ ＊キロン ＊リリス
    '合 ＊ 0	60	90	120	180	30	45	72	144	150	
    '角度幅° 5	5	5	5	5	2.5	2.5	2.5	2.5	2.5	
    Private tip() As Bitmap
    ''' <summary>
    ''' Aspect code for each chart and pair, asp(chart, a, b) with a &lt; b. Indices 0–17 are bodies
    ''' 1–18, 18 is the Asc and 19 the MC. 0 means no aspect; otherwise the code is (k+1)*2 for a
    ''' wide or (k+1)*2+1 for a close aspect of aasp column k, so codes run from 2 to 21.
    ''' </summary>
    Private asp(,,) As Integer
    ''' <summary>
    ''' Cross-chart aspect codes, asp2(outer, inner). Uses the same entry numbering and code scheme
    ''' as asp, but is filled for all 20×20 pairs.
    ''' </summary>
    Private asp2(,) As Integer
    ''' <summary>
    ''' Row 0 holds the aspect angles in degrees and row 1 the orb for each. Column k is the k used
    ''' in the aspect codes.
    ''' </summary>
    Private aasp(,) As Double
    ''' <summary>
    ''' Fill brush for each aspect code, indexed by the code itself. Even codes (wide) get the
    ''' lighter shade of each pair, odd codes (close) the deeper one.
    ''' </summary>
    Private brs() As Brush

    ''' <summary>
    ''' Reading texts for 31 entries: 0 is a placeholder, 1–18 are the bodies in the same order as
    ''' tip and planets, and 19–30 are the signs from 0° onward.
    ''' </summary>
    Private means() As Mean

    ''' <summary>
    ''' Removes itself from Application.ApplicationExit, matching the AddHandler at the start of
    ''' Form1_Load.
    ''' </summary>
    Private Sub Application_ApplicationExit(sender As Object, e As EventArgs)
        'イベントの登録を解除
        RemoveHandler Application.ApplicationExit, AddressOf Application_ApplicationExit
    End Sub

    ''' <summary>
    ''' Builds every lookup table before the first chart: icons in tip, brushes, the aspect table
    ''' and the means texts. It then calls Make(True) for the first chart and starts Timer1. Make
    ''' has to come after these tables because it draws with tip and brs.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '終了時のイベントハンドラを追加
        AddHandler Application.ApplicationExit, AddressOf Application_ApplicationExit


        ' 43 icon slots: 0–18 for the bodies (slot 0 is a second copy of the sun), 19 for the Asc,
        ' 20 for the MC, 21–32 for the signs and 33–42 for the aspect symbols. Every slot uses the
        ' same read-or-blank pattern.
        ReDim tip(42)
        ' Each file is opened by a path relative to the current directory and read through a
        ' FileStream, which is closed as soon as Bitmap.FromStream returns.
        Try
            Dim fs = New System.IO.FileStream("res\\sun.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(0) = bmp
        Catch ex As Exception
            ' On any failure the slot gets a blank 256×256 bitmap. Every DrawImage call reads the
            ' source rectangle 0,0,256,256, so it still finds an image, and the chart draws
            ' without that icon.
            tip(0) = New Bitmap(256, 256)
        End Try
        ' From slot 1 on, body indices match planets(m, j) and means(j), so the drawing code can
        ' use tip(j) for body j directly.
        Try
            Dim fs = New System.IO.FileStream("res\\sun.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(1) = bmp
        Catch ex As Exception
            tip(1) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\moon.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(2) = bmp
        Catch ex As Exception
            tip(2) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\mercury.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(3) = bmp
        Catch ex As Exception
            tip(3) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\venus.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(4) = bmp
        Catch ex As Exception
            tip(4) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\mars.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(5) = bmp
        Catch ex As Exception
            tip(5) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\jupiter.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(6) = bmp
        Catch ex As Exception
            tip(6) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\saturn.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(7) = bmp
        Catch ex As Exception
            tip(7) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\uranus.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(8) = bmp
        Catch ex As Exception
            tip(8) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\neptune.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(9) = bmp
        Catch ex As Exception
            tip(9) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\pluto.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(10) = bmp
        Catch ex As Exception
            tip(10) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\ceres.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(11) = bmp
        Catch ex As Exception
            tip(11) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\pallas.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(12) = bmp
        Catch ex As Exception
            tip(12) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\juno.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(13) = bmp
        Catch ex As Exception
            tip(13) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\vesta.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(14) = bmp
        Catch ex As Exception
            tip(14) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\chiron.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(15) = bmp
        Catch ex As Exception
            tip(15) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\lilith.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(16) = bmp
        Catch ex As Exception
            tip(16) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\dragonhead.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(17) = bmp
        Catch ex As Exception
            tip(17) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\dragontail.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(18) = bmp
        Catch ex As Exception
            tip(18) = New Bitmap(256, 256)
        End Try
        ' Slots 19 and 20 hold the Asc and MC icons. The grid-label loops reach them by carrying
        ' the body counter past 18.
        Try
            Dim fs = New System.IO.FileStream("res\\asc.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(19) = bmp
        Catch ex As Exception
            tip(19) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\mc.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(20) = bmp
        Catch ex As Exception
            tip(20) = New Bitmap(256, 256)
        End Try
        ' Signs fill slots 21–32 in order from 0°, so DrawDeg picks a sign icon as 21 + Floor(deg
        ' / 30), e.g. 95° gives slot 24.
        Try
            Dim fs = New System.IO.FileStream("res\\aries.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(21) = bmp
        Catch ex As Exception
            tip(21) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\taurus.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(22) = bmp
        Catch ex As Exception
            tip(22) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\gemini.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(23) = bmp
        Catch ex As Exception
            tip(23) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\cancer.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(24) = bmp
        Catch ex As Exception
            tip(24) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\leo.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(25) = bmp
        Catch ex As Exception
            tip(25) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\virgo.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(26) = bmp
        Catch ex As Exception
            tip(26) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\libra.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(27) = bmp
        Catch ex As Exception
            tip(27) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\scorpio.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(28) = bmp
        Catch ex As Exception
            tip(28) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\sagittarius.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(29) = bmp
        Catch ex As Exception
            tip(29) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\capricorn.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(30) = bmp
        Catch ex As Exception
            tip(30) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\aquarius.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(31) = bmp
        Catch ex As Exception
            tip(31) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\pisces.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(32) = bmp
        Catch ex As Exception
            tip(32) = New Bitmap(256, 256)
        End Try

        ' Aspect symbols 33–42 follow the aasp column order. Drawing uses slot Floor(code / 2) +
        ' 32, so codes 6 and 7 (k = 2, 90°) both give 35.
        Try
            Dim fs = New System.IO.FileStream("res\\conjunction.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(33) = bmp
        Catch ex As Exception
            tip(33) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\sextile.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(34) = bmp
        Catch ex As Exception
            tip(34) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\square.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(35) = bmp
        Catch ex As Exception
            tip(35) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\trine.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(36) = bmp
        Catch ex As Exception
            tip(36) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\opposition.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(37) = bmp
        Catch ex As Exception
            tip(37) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\semisextile.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(38) = bmp
        Catch ex As Exception
            tip(38) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\semisquare.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(39) = bmp
        Catch ex As Exception
            tip(39) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\quintile.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(40) = bmp
        Catch ex As Exception
            tip(40) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\biquintile.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(41) = bmp
        Catch ex As Exception
            tip(41) = New Bitmap(256, 256)
        End Try
        Try
            Dim fs = New System.IO.FileStream("res\\quincunx.bmp", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim bmp = DirectCast(Bitmap.FromStream(fs), Bitmap) '画像を読み込む
            fs.Close()
            tip(42) = bmp
        Catch ex As Exception
            tip(42) = New Bitmap(256, 256)
        End Try


        '黒 ＊白 ＊レモン色 ＊黄色 ＊薄ピンク ＊濃ピンク ＊薄水色 ＊濃水色　＊ピンク　＊濃ピンク　＊水色　＊濃水色　＊ピンク　＊濃ピンク　＊水色　＊濃水色　＊モスグリーン　＊緑　＊モスグリーン　＊緑　＊レモン色　＊黄色
        brs = New Brush(21) {}
        ' Codes 0 and 1 never occur as aspect codes because the smallest is (0+1)*2 = 2. Slots
        ' 2–21 hold one light/deep pair for each aasp column.
        brs(0) = Brushes.Black
        brs(1) = Brushes.White
        ' Code 2 is a wide conjunction and 3 a close one. The same light/deep pattern repeats
        ' every two codes, ending with 20 and 21 for column 9.
        brs(2) = Brushes.LemonChiffon
        brs(3) = Brushes.Yellow
        brs(4) = Brushes.LightPink
        brs(5) = Brushes.DeepPink
        brs(6) = Brushes.LightBlue
        brs(7) = Brushes.Blue
        brs(8) = Brushes.LightPink
        brs(9) = Brushes.DeepPink
        brs(10) = Brushes.LightBlue
        brs(11) = Brushes.Blue
        brs(12) = Brushes.LightPink
        brs(13) = Brushes.DeepPink
        brs(14) = Brushes.LightBlue
        brs(15) = Brushes.Blue
        brs(16) = Brushes.LightGreen
        brs(17) = Brushes.Green
        brs(18) = Brushes.LightGreen
        brs(19) = Brushes.Green
        brs(20) = Brushes.LemonChiffon
        brs(21) = Brushes.Yellow

        ' The column order fixes the aspect codes: column k gives codes (k+1)*2 and (k+1)*2+1,
        ' e.g. 150° at k = 9 gives 20 or 21.
        aasp = New Double(1, 9) {}
        aasp(0, 0) = 0
        aasp(0, 1) = 60
        aasp(0, 2) = 90
        aasp(0, 3) = 120
        aasp(0, 4) = 180
        aasp(0, 5) = 30
        aasp(0, 6) = 45
        aasp(0, 7) = 72
        aasp(0, 8) = 144
        aasp(0, 9) = 150
        ' Orbs in degrees. A separation within half the orb counts as close and one within the
        ' full orb as wide, e.g. 120° ± 2.5 is close and ± 5 is wide.
        aasp(1, 0) = 5
        aasp(1, 1) = 5
        aasp(1, 2) = 5
        aasp(1, 3) = 5
        aasp(1, 4) = 5
        ' The last five angles get half the orb of the first five.
        aasp(1, 5) = 2.5
        aasp(1, 6) = 2.5
        aasp(1, 7) = 2.5
        aasp(1, 8) = 2.5
        aasp(1, 9) = 2.5


        ' The 31 entries are filled in index order. DispText reads means(i) for bodies 1–14 and
        ' means(19 + sign) for signs, so the order of the blocks below must not change.
        means = New Mean(30) {}
        ' index, gova and word are built once and rewritten between constructor calls. Each Mean
        ' therefore receives whatever these arrays hold at the moment of its own call.
        Dim index() As Integer = New Integer(2) {}
        Dim gova() As Integer = New Integer(2) {}
        Dim word(1, 11) As String

        ' Entry 0 gets all-empty word tables. DispText never reads entry 0, because its body loops
        ' start at 1 and signs start at 19.
        Dim nam As String = "地球"
        Dim base As String = ""
        Dim thing As String = ""
        Dim ru As String = ""


        word(0, 0) = ""
        word(0, 1) = ""
        word(0, 2) = ""
        word(0, 3) = ""
        word(0, 4) = ""
        word(0, 5) = ""
        word(0, 6) = ""
        word(0, 7) = ""
        word(0, 8) = ""
        word(0, 9) = ""
        word(0, 10) = ""
        word(0, 11) = ""
        word(1, 0) = ""
        word(1, 1) = ""
        word(1, 2) = ""
        word(1, 3) = ""
        word(1, 4) = ""
        word(1, 5) = ""
        word(1, 6) = ""
        word(1, 7) = ""
        word(1, 8) = ""
        word(1, 9) = ""
        word(1, 10) = ""
        word(1, 11) = ""
        means(0) = New Mean(nam, base, thing, ru, index, gova, word)
        '太陽
        nam = "太陽"
        base = "生命の与え主"
        thing = "政府,父親,主人,夫,男性"
        ru = ""
        ' DispText reads row 0 of word with the sign index (0–11) of the body's longitude, and row
        ' 1 with the house index (0–11).
        word(0, 0) = "積極的"
        word(0, 1) = "保守的"
        word(0, 2) = "知能的"
        word(0, 3) = "内向的"
        word(0, 4) = "楽天的"
        word(0, 5) = "批判的"
        word(0, 6) = "協調的"
        word(0, 7) = "情熱的"
        word(0, 8) = "外交的"
        word(0, 9) = "権威的"
        word(0, 10) = "革新的"
        word(0, 11) = "神秘的"
        word(1, 0) = "活力"
        word(1, 1) = "財力"
        word(1, 2) = "筆力"
        word(1, 3) = "家庭"
        word(1, 4) = "恋愛"
        word(1, 5) = "奉仕"
        word(1, 6) = "協調"
        word(1, 7) = "他力"
        word(1, 8) = "信仰"
        word(1, 9) = "責任"
        word(1, 10) = "社交"
        word(1, 11) = "隠居"
        means(1) = New Mean(nam, base, thing, ru, index, gova, word)
        '月
        nam = "月"
        base = "感受性"
        thing = "母親,妻,女性"
        ru = ""
        word(0, 0) = "猛進的"
        word(0, 1) = "保身的"
        word(0, 2) = "直感的"
        word(0, 3) = "情緒不安定"
        word(0, 4) = "包容力の欠如"
        word(0, 5) = "知性的"
        word(0, 6) = "限定的"
        word(0, 7) = "策謀的"
        word(0, 8) = "一方的"
        word(0, 9) = "自主的"
        word(0, 10) = "慇懃,体裁屋"
        word(0, 11) = "浪漫的"
        word(1, 0) = "空想"
        word(1, 1) = "出費"
        word(1, 2) = "調査"
        word(1, 3) = "家屋"
        word(1, 4) = "移気"
        word(1, 5) = "弱気"
        word(1, 6) = "普遍"
        word(1, 7) = "相続"
        word(1, 8) = "旅行"
        word(1, 9) = "変動"
        word(1, 10) = "社交"
        word(1, 11) = "孤独"
        means(2) = New Mean(nam, base, thing, ru, index, gova, word)
        '水星
        nam = "水星"
        base = "流動性"
        thing = "通信,交通,商売,旅行,兄弟"
        ru = ""
        word(0, 0) = "商才"
        word(0, 1) = "現世的なこと"
        word(0, 2) = "霊能,文筆"
        word(0, 3) = "学芸全般"
        word(0, 4) = "顕示的なこと"
        word(0, 5) = "実務的なこと"
        word(0, 6) = "知的,音楽的"
        word(0, 7) = "霊的な活動"
        word(0, 8) = "宗教,出版"
        word(0, 9) = "建設"
        word(0, 10) = "開発,研究"
        word(0, 11) = "非現世的なこと"
        word(1, 0) = "気転"
        word(1, 1) = "商才"
        word(1, 2) = "学才"
        word(1, 3) = "引越"
        word(1, 4) = "賢児"
        word(1, 5) = "秘書"
        word(1, 6) = "広報"
        word(1, 7) = "過敏"
        word(1, 8) = "才知"
        word(1, 9) = "文才"
        word(1, 10) = "不信"
        word(1, 11) = "陰気"
        means(3) = New Mean(nam, base, thing, ru, index, gova, word)
        '金星
        nam = "金星"
        base = "妻,財産,愛,芸術"
        thing = "恋愛,結婚,装飾品"
        ru = ""
        word(0, 0) = "衝動的"
        word(0, 1) = "実利的"
        word(0, 2) = "理知的"
        word(0, 3) = "受動的"
        word(0, 4) = "顕示的"
        word(0, 5) = "批判的"
        word(0, 6) = "外交的"
        word(0, 7) = "秘密的"
        word(0, 8) = "野心的"
        word(0, 9) = "独善的"
        word(0, 10) = "博愛的"
        word(0, 11) = "陰湿的"
        word(1, 0) = "美貌"
        word(1, 1) = "金力"
        word(1, 2) = "芸術"
        word(1, 3) = "平安"
        word(1, 4) = "芸能"
        word(1, 5) = "失財"
        word(1, 6) = "結婚"
        word(1, 7) = "遺産"
        word(1, 8) = "出版"
        word(1, 9) = "政治"
        word(1, 10) = "友人"
        word(1, 11) = "邪悪"
        means(4) = New Mean(nam, base, thing, ru, index, gova, word)
        '火星
        nam = "火星"
        base = "積極性"
        thing = "運動,争い,外科,年下の男"
        ru = ""
        word(0, 0) = "早合点,準備不足"
        word(0, 1) = "頑固さ"
        word(0, 2) = "器用さ"
        word(0, 3) = "家庭内の問題"
        word(0, 4) = "自信過剰"
        word(0, 5) = "決断力の欠如"
        word(0, 6) = "油断"
        word(0, 7) = "自暴自棄"
        word(0, 8) = "冒険心の過剰"
        word(0, 9) = "傲慢,我儘"
        word(0, 10) = "無軌道"
        word(0, 11) = "非現実的態度"
        word(1, 0) = "速戦"
        word(1, 1) = "贅沢"
        word(1, 2) = "筆禍"
        word(1, 3) = "損失"
        word(1, 4) = "投機"
        word(1, 5) = "手術"
        word(1, 6) = "離婚"
        word(1, 7) = "裁判"
        word(1, 8) = "客死"
        word(1, 9) = "外科"
        word(1, 10) = "不調"
        word(1, 11) = "詐欺"
        means(5) = New Mean(nam, base, thing, ru, index, gova, word)
        '木星
        nam = "木星"
        base = "保護"
        thing = "儀式,宗教,研究,妻の里方"
        ru = ""
        word(0, 0) = "開発的"
        word(0, 1) = "公平"
        word(0, 2) = "人道的"
        word(0, 3) = "同情的"
        word(0, 4) = "寛大"
        word(0, 5) = "唯物的"
        word(0, 6) = "楽観的"
        word(0, 7) = "利権的"
        word(0, 8) = "唯心的"
        word(0, 9) = "建設的"
        word(0, 10) = "慈悲的"
        word(0, 11) = "利他的"
        word(1, 0) = "同情"
        word(1, 1) = "財産"
        word(1, 2) = "上品"
        word(1, 3) = "幸福"
        word(1, 4) = "投資"
        word(1, 5) = "経営"
        word(1, 6) = "協同"
        word(1, 7) = "財力"
        word(1, 8) = "名誉"
        word(1, 9) = "飲食"
        word(1, 10) = "親友"
        word(1, 11) = "神秘"
        means(6) = New Mean(nam, base, thing, ru, index, gova, word)
        '土星
        nam = "土星"
        base = "制限"
        thing = "規律,教育,安定,不動産"
        ru = ""
        word(0, 0) = "野心的"
        word(0, 1) = "頑固"
        word(0, 2) = "策略的"
        word(0, 3) = "悲観的"
        word(0, 4) = "精神的"
        word(0, 5) = "質素"
        word(0, 6) = "論争的"
        word(0, 7) = "孤独"
        word(0, 8) = "反抗的"
        word(0, 9) = "懐疑的"
        word(0, 10) = "忍従的"
        word(0, 11) = "空想的"
        word(1, 0) = "臆病"
        word(1, 1) = "吝嗇"
        word(1, 2) = "堅実"
        word(1, 3) = "不幸"
        word(1, 4) = "不満"
        word(1, 5) = "病身"
        word(1, 6) = "晩婚"
        word(1, 7) = "損害"
        word(1, 8) = "外患"
        word(1, 9) = "権威"
        word(1, 10) = "心友"
        word(1, 11) = "占星"
        means(7) = New Mean(nam, base, thing, ru, index, gova, word)
        '天王星
        nam = "天王星"
        base = "変化"
        thing = "改革,離別,不安定,電撃"
        ru = ""
        word(0, 0) = "自由"
        word(0, 1) = "強情"
        word(0, 2) = "変人"
        word(0, 3) = "風変り"
        word(0, 4) = "楽観的"
        word(0, 5) = "詮索"
        word(0, 6) = "客観的"
        word(0, 7) = "集中的"
        word(0, 8) = "研究的"
        word(0, 9) = "企業的"
        word(0, 10) = "創作的"
        word(0, 11) = "霊視的"
        word(1, 0) = "自由"
        word(1, 1) = "投機"
        word(1, 2) = "発明"
        word(1, 3) = "不安"
        word(1, 4) = "創造"
        word(1, 5) = "突発"
        word(1, 6) = "欲情"
        word(1, 7) = "事故"
        word(1, 8) = "探検"
        word(1, 9) = "融通"
        word(1, 10) = "変心"
        word(1, 11) = "気転"
        means(8) = New Mean(nam, base, thing, ru, index, gova, word)
        '海王星
        nam = "海王星"
        base = "見えないもの"
        thing = "石油,石油製品,霊感,海"
        ru = ""
        word(0, 0) = "同情"
        word(0, 1) = "投資"
        word(0, 2) = "詩文"
        word(0, 3) = "理想"
        word(0, 4) = "階級意識"
        word(0, 5) = "霊感"
        word(0, 6) = "想像"
        word(0, 7) = "懐疑"
        word(0, 8) = "野心"
        word(0, 9) = "細心"
        word(0, 10) = "友愛"
        word(0, 11) = "寛大"
        word(1, 0) = "夢想"
        word(1, 1) = "無駄"
        word(1, 2) = "情緒"
        word(1, 3) = "孤独"
        word(1, 4) = "芸術"
        word(1, 5) = "弱気"
        word(1, 6) = "抑圧"
        word(1, 7) = "過敏"
        word(1, 8) = "神秘"
        word(1, 9) = "曖昧"
        word(1, 10) = "同情"
        word(1, 11) = "架空"
        means(9) = New Mean(nam, base, thing, ru, index, gova, word)
        '冥王星
        nam = "冥王星"
        base = "極限"
        thing = "原子力,絶頂"
        ru = ""
        word(0, 0) = "実行"
        word(0, 1) = "保全"
        word(0, 2) = "理論"
        word(0, 3) = "実験"
        word(0, 4) = "干渉"
        word(0, 5) = "混迷"
        word(0, 6) = "改訂"
        word(0, 7) = "失意"
        word(0, 8) = "拡張"
        word(0, 9) = "強圧"
        word(0, 10) = "自由"
        word(0, 11) = "同情"
        word(1, 0) = "勇気"
        word(1, 1) = "融通"
        word(1, 2) = "適応"
        word(1, 3) = "変動"
        word(1, 4) = "衝動"
        word(1, 5) = "博愛"
        word(1, 6) = "協力"
        word(1, 7) = "正義"
        word(1, 8) = "旅行"
        word(1, 9) = "独力"
        word(1, 10) = "押付"
        word(1, 11) = "神秘"
        means(10) = New Mean(nam, base, thing, ru, index, gova, word)
        'セレス
        nam = "セレス"
        base = "献身"
        thing = "農業,妊娠,永続,献身"
        ru = ""
        ' From here on only row 1 is set, so row 0 still holds the previous entry's words when
        ' this constructor is called. DispText reads row 0 only for bodies 1–10.
        word(1, 0) = "創造"
        word(1, 1) = "収穫"
        word(1, 2) = "研究"
        word(1, 3) = "忍従"
        word(1, 4) = "発明"
        word(1, 5) = "奉仕"
        word(1, 6) = "献身"
        word(1, 7) = "闘争"
        word(1, 8) = "実務"
        word(1, 9) = "信頼"
        word(1, 10) = "開発"
        word(1, 11) = "引退"
        means(11) = New Mean(nam, base, thing, ru, index, gova, word)
        'パラス
        nam = "パラス"
        base = "調和"
        thing = "経済的なものを含まない純愛"
        ru = ""
        word(1, 0) = "芸術"
        word(1, 1) = "賞与"
        word(1, 2) = "文芸"
        word(1, 3) = "安泰"
        word(1, 4) = "芸能"
        word(1, 5) = "福祉"
        word(1, 6) = "社交"
        word(1, 7) = "再建"
        word(1, 8) = "自信"
        word(1, 9) = "役得"
        word(1, 10) = "親友"
        word(1, 11) = "直感"
        means(12) = New Mean(nam, base, thing, ru, index, gova, word)
        'ジュノー
        nam = "ジュノー"
        base = "権利"
        thing = "権利の主張と弁護"
        ru = ""
        word(1, 0) = "主張"
        word(1, 1) = "請求"
        word(1, 2) = "芸力"
        word(1, 3) = "復権"
        word(1, 4) = "愛妾"
        word(1, 5) = "配当"
        word(1, 6) = "恋人"
        word(1, 7) = "自由"
        word(1, 8) = "迷信"
        word(1, 9) = "強権"
        word(1, 10) = "逸脱"
        word(1, 11) = "恋敵"
        means(13) = New Mean(nam, base, thing, ru, index, gova, word)
        'ベスタ
        nam = "ベスタ"
        base = "義務"
        thing = "義務の履行,厳密な検査"
        ru = ""
        word(1, 0) = "禁欲"
        word(1, 1) = "支払"
        word(1, 2) = "浄化"
        word(1, 3) = "責任"
        word(1, 4) = "忍従"
        word(1, 5) = "責務"
        word(1, 6) = "情欲"
        word(1, 7) = "忍耐"
        word(1, 8) = "献身"
        word(1, 9) = "義務"
        word(1, 10) = "義理"
        word(1, 11) = "犠牲"
        means(14) = New Mean(nam, base, thing, ru, index, gova, word)
        'キロン
        nam = "キロン"
        base = "医術,占術"
        thing = ""
        ru = ""
        word(1, 0) = ""
        word(1, 1) = ""
        word(1, 2) = ""
        word(1, 3) = ""
        word(1, 4) = ""
        word(1, 5) = ""
        word(1, 6) = ""
        word(1, 7) = ""
        word(1, 8) = ""
        word(1, 9) = ""
        word(1, 10) = ""
        word(1, 11) = ""
        means(15) = New Mean(nam, base, thing, ru, index, gova, word)
        'リリス
        nam = "リリス"
        base = ""
        thing = ""
        ru = ""
        word(1, 0) = ""
        word(1, 1) = ""
        word(1, 2) = ""
        word(1, 3) = ""
        word(1, 4) = ""
        word(1, 5) = ""
        word(1, 6) = ""
        word(1, 7) = ""
        word(1, 8) = ""
        word(1, 9) = ""
        word(1, 10) = ""
        word(1, 11) = ""
        means(16) = New Mean(nam, base, thing, ru, index, gova, word)
        'ドラゴンヘッド
        nam = "ドラゴンヘッド"
        base = "社会性"
        thing = ""
        ru = ""
        ' No word assignments here: the call receives both rows as the previous entry left them.
        means(17) = New Mean(nam, base, thing, ru, index, gova, word)
        'ドラゴンテイル
        nam = "ドラゴンテイル"
        base = "反社会性"
        thing = ""
        ru = ""
        means(18) = New Mean(nam, base, thing, ru, index, gova, word)

        '牡羊座
        nam = "牡羊座"
        base = "粗野"
        thing = "始め,前面,実行力"
        ru = "顔"
        index(0) = 5
        index(1) = 0
        index(2) = 1
        gova(0) = 5
        gova(1) = 1
        gova(2) = 6
        means(19) = New Mean(nam, base, thing, ru, index, gova, word)
        '牡牛座
        nam = "牡牛座"
        base = "保守"
        thing = "声楽,後面,安定的"
        ru = "首"
        index(0) = 4
        index(1) = 0
        index(2) = 2
        gova(0) = 4
        gova(1) = 3
        gova(2) = 7
        means(20) = New Mean(nam, base, thing, ru, index, gova, word)
        '双子座
        nam = "双子座"
        base = "鋭敏"
        thing = "話術,安請け合い"
        ru = "胸,肺"
        index(0) = 3
        index(1) = 0
        index(2) = 0
        gova(0) = 3
        gova(1) = 4
        gova(2) = 8
        means(21) = New Mean(nam, base, thing, ru, index, gova, word)
        '蟹座
        nam = "蟹座"
        base = "感得"
        thing = "納得,ヒステリー"
        ru = "胃"
        index(0) = 2
        index(1) = 0
        index(2) = 6
        gova(0) = 2
        gova(1) = 10
        gova(2) = 9
        means(22) = New Mean(nam, base, thing, ru, index, gova, word)
        '獅子座
        nam = "獅子座"
        base = "自信"
        thing = "顕示,派手なこと"
        ru = "心臓"
        index(0) = 1
        index(1) = 0
        index(2) = 10
        gova(0) = 1
        gova(1) = 6
        gova(2) = 5
        means(23) = New Mean(nam, base, thing, ru, index, gova, word)
        '乙女座
        nam = "乙女座"
        base = "分析"
        thing = "理解,批判的"
        ru = "腹"
        index(0) = 3
        index(1) = 0
        index(2) = 3
        gova(0) = 3
        gova(1) = 7
        gova(2) = 4
        means(24) = New Mean(nam, base, thing, ru, index, gova, word)
        '天秤座
        nam = "天秤座"
        base = "気転"
        thing = "平衡,外交的付き合い"
        ru = "腰"
        index(0) = 4
        index(1) = 0
        index(2) = 7
        gova(0) = 4
        gova(1) = 8
        gova(2) = 3
        means(25) = New Mean(nam, base, thing, ru, index, gova, word)
        '蠍座
        nam = "蠍座"
        base = "情熱"
        thing = "執着,計画的実行"
        ru = "性器"
        index(0) = 10
        index(1) = 5
        index(2) = 8
        gova(0) = 10
        gova(1) = 9
        gova(2) = 2
        means(26) = New Mean(nam, base, thing, ru, index, gova, word)
        '射手座
        nam = "射手座"
        base = "冒険"
        thing = "目的,やりっぱなし"
        ru = "上脚"
        index(0) = 6
        index(1) = 0
        index(2) = 0
        gova(0) = 6
        gova(1) = 5
        gova(2) = 1
        means(27) = New Mean(nam, base, thing, ru, index, gova, word)
        '山羊座
        nam = "山羊座"
        base = "自我"
        thing = "頑固,頑張り"
        ru = "骨格"
        index(0) = 7
        index(1) = 0
        index(2) = 5
        gova(0) = 7
        gova(1) = 4
        gova(2) = 3
        means(28) = New Mean(nam, base, thing, ru, index, gova, word)
        '水瓶座
        nam = "水瓶座"
        base = "独創"
        thing = "発明,博愛,理想"
        ru = "脚部"
        index(0) = 8
        index(1) = 7
        index(2) = 9
        gova(0) = 8
        gova(1) = 3
        gova(2) = 4
        means(29) = New Mean(nam, base, thing, ru, index, gova, word)
        '魚座
        nam = "魚座"
        base = "交感"
        thing = "霊的,曖昧"
        ru = "足の裏"
        index(0) = 9
        index(1) = 6
        index(2) = 4
        gova(0) = 9
        gova(1) = 2
        gova(2) = 10
        means(30) = New Mean(nam, base, thing, ru, index, gova, word)


        ' True lets the first chart be drawn even when Form2 is dismissed with No or Cancel, using
        ' the field defaults.
        Make(True)

        ' Ticks start only after the first Make, so FrameMove finds planets already filled.
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Runs on every tick, even when paused with dt = 0, so the outer chart is rebuilt and
        ' redrawn continuously.
        FrameMove()

    End Sub

    Private Sub ButtonMake_Click(sender As Object, e As EventArgs) Handles ButtonMake.Click

        ' False means that dismissing Form2 with No or Cancel keeps the current chart and the
        ' animation state.
        Make(False)

    End Sub

    Private Sub ButtonRewind_Click(sender As Object, e As EventArgs) Handles ButtonRewind.Click

        ' Only changes dt; the chart moves on later ticks in FrameMove.
        Rewind()

    End Sub

    Private Sub ButtonRun_Click(sender As Object, e As EventArgs) Handles ButtonRun.Click

        Run()

    End Sub

    Private Sub ButtonPause_Click(sender As Object, e As EventArgs) Handles ButtonPause.Click

        ' Stops the motion but keeps time, so Run continues from the current position.
        Pause()

    End Sub

    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click

        ' Saves what is on screen, not a fresh render.
        Export()

    End Sub

    Private Sub ButtonReading_Click(sender As Object, e As EventArgs) Handles ButtonReading.Click

        ' The reading uses the charts currently held in planets, including any animation offset.
        Reading()

    End Sub

    ''' <summary>
    ''' Builds the text reading into a new Form3, shows it modally, and disposes it once the dialog
    ''' closes.
    ''' </summary>
    Private Sub Reading()

        Dim f As New Form3

        DispText(f)

        f.ShowDialog()

        f.Dispose()

    End Sub

    Private Sub Rewind()

        ' dt is seconds of chart time per timer tick, negative to run backwards. Speed 1.0 gives
        ' 3600 s, one hour per tick. With the Timer's default 100 ms interval, that is ten hours
        ' per second. Text that Double.TryParse cannot read leaves dt as it was.
        Dim speed As Double
        If Double.TryParse(TextBoxSpeed.Text, speed) Then dt = -3600 * speed

    End Sub

    Private Sub Run()

        Dim speed As Double
        ' Reads the speed box the same way as Rewind but moves forward, e.g. 0.5 gives 1800 s per
        ' tick.
        If Double.TryParse(TextBoxSpeed.Text, speed) Then dt = 3600 * speed

    End Sub

    Private Sub Pause()

        ' time is kept, so the chart stays where it is; FrameMove still redraws on every tick.
        dt = 0

    End Sub

    ''' <summary>
    ''' Writes the current chart image as a JPEG file chosen by the user. Nothing is written if the
    ''' dialog is not confirmed with OK.
    ''' </summary>
    Private Sub Export()

        Dim sfd As New SaveFileDialog()

        sfd.FileName = "新しいファイル.jpg" 'デフォルトでカレントディレクトリのファイルを指定

        sfd.Filter = "jpgファイル(*.jpg;*.jpeg)|*.jpg;*.jpeg|すべてのファイル(*.*)|*.*"
        'はじめのファイルの種類を指定
        sfd.FilterIndex = 2

        sfd.Title = "保存先のファイルを選択してください"

        'ダイアログが閉じる前にカレントディレクトリを復元
        sfd.RestoreDirectory = True

        If sfd.ShowDialog() = DialogResult.OK Then

            ' A copy of the displayed bitmap is saved and then disposed, leaving
            ' PictureBoxHS.Image untouched.
            Dim img As New Bitmap(PictureBoxHS.Image)
            img.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)

            img.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Fills f.TextBox1 with the reading. For each chart it gives the sign and meanings of bodies
    ''' 1–10, then lists which of bodies 1–14 fall in each of the 12 houses, with their keywords.
    ''' The outer chart comes first; the inner one is added only when chart is False.
    ''' </summary>
    Private Sub DispText(f As Form3)

        ' Legend matching brs: light colours mark wide aspects (even codes) and deep colours close
        ' aspects (odd codes).
        f.TextBox1.Text = "アスペクトは赤は良い相関です。青は悪い相関です。" & vbCrLf &
            "緑は努力を要します。黄は組合せによります。" & vbCrLf &
            "薄い色は角度が外れていて、濃い色は角度がぴったりです" & vbCrLf & vbCrLf

        Dim asc As Double
        Dim min As Double
        Dim max As Double
        Dim dif As Double
        Dim bl As Boolean
        ' House index 0–11 for each body, stored as ho(i - 1) for body i = 1–14. The inner pass
        ' reuses the array and overwrites the slots where its house search finds a match.
        Dim ho(13) As Integer


        '----- Outer Circle -----
        f.TextBox1.Text = f.TextBox1.Text & "Outer Circle を見ます" & vbCrLf & vbCrLf
        '惑星の星座と意味の表示
        For i As Integer = 1 To 10
            ' VB Mod keeps the sign of the dividend, so a negative longitude is lifted into 0–360,
            ' e.g. -10 Mod 360 = -10, then +360 = 350, sign index 11.
            asc = planets(0, i).m_el Mod 360
            If asc < 0 Then asc = asc + 360
            ' 19 + Floor(asc / 30) maps 0–359.99° onto sign entries 19–30, e.g. 95° gives 19 + 3 =
            ' 22.
            f.TextBox1.Text = f.TextBox1.Text & means(i).name & " は " & means(19 + Math.Floor(asc / 30)).name _
                & " にあります" & vbCrLf
            ' The base and thing texts of the body come first, then those of its sign, each on its
            ' own line.
            f.TextBox1.Text = f.TextBox1.Text & means(i).name & " の基本的意味は " & means(i).base & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(i).name & " の当てはまる事柄は " & means(i).thing & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(19 + Math.Floor(asc / 30)).name & " の基本的意味は " & means(19 + Math.Floor(asc / 30)).base & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(19 + Math.Floor(asc / 30)).name & " の当てはまる事柄は " & means(19 + Math.Floor(asc / 30)).thing & vbCrLf
            ' Row 0 of the body's word table, indexed by sign, gives the keyword for this
            ' body-and-sign pairing.
            f.TextBox1.Text = f.TextBox1.Text & "この組み合わせのキーワードは " & means(i).word(0, Math.Floor(asc / 30)) & vbCrLf & vbCrLf
        Next

        '各星のハウス情報記録
        For i As Integer = 1 To 14
            ' House search runs from cusp j to cusp j + 1, with cusp 11 wrapping to cusp 0. When
            ' the span passes 0°, dif is made positive and longitudes below its end are raised by
            ' 360 to meet the raised end. Example: cusps 340 and 10 with a body at 5 test 365
            ' against 340–370, giving house 12 (j = 11). ho keeps the house index 0–11.
            For j As Integer = 0 To 11
                bl = False
                min = planets(0, 0).m_hs(j)
                If j = 11 Then
                    max = planets(0, 0).m_hs(0)
                Else
                    max = planets(0, 0).m_hs(j + 1)
                End If
                dif = max - min
                If dif < 0 Then
                    dif += 360
                    bl = True
                End If
                asc = planets(0, i).m_el
                If bl Then If asc < max Then asc += 360
                ' Both ends are inclusive and the search stops at the first hit, so a body lying
                ' exactly on a cusp goes to the earlier of the two houses.
                If min <= asc And asc <= min + dif Then
                    ' ho is zero-based; house j is printed below as j + 1.
                    ho(i - 1) = j
                    Exit For
                End If
            Next
        Next

        'ハウスの情報表示
        For i As Integer = 0 To 11 'ハウス
            ' One block per house lists the bodies whose ho equals the house index; an empty house
            ' prints an empty list.
            f.TextBox1.Text = f.TextBox1.Text & "第" & String.Format("{0}", i + 1) & "ハウス には " & vbCrLf
            For j As Integer = 1 To 14
                If ho(j - 1) = i Then f.TextBox1.Text = f.TextBox1.Text & means(j).name & ","
            Next
            f.TextBox1.Text = f.TextBox1.Text & vbCrLf & "があります" & vbCrLf & "キーワードは "
            For j As Integer = 1 To 14
                ' Row 1 of word, indexed by house, gives each body's keyword for that house.
                If ho(j - 1) = i Then f.TextBox1.Text = f.TextBox1.Text & means(j).word(1, i) & ","
            Next
            f.TextBox1.Text = f.TextBox1.Text & " です" & vbCrLf & vbCrLf
        Next

        ' Single-chart mode has only the outer circle, so the reading ends here.
        If chart Then Exit Sub

        '----- Inner Circle -----
        f.TextBox1.Text = f.TextBox1.Text & "Inner Circle を見ます" & vbCrLf & vbCrLf
        '惑星の表示
        For i As Integer = 1 To 10
            ' Inner-chart pass: the same sign, house and keyword steps as above, reading
            ' planets(1, ...).
            asc = planets(1, i).m_el Mod 360
            If asc < 0 Then asc = asc + 360
            f.TextBox1.Text = f.TextBox1.Text & means(i).name & " は " & means(19 + Math.Floor(asc / 30)).name _
                & " にあります" & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(i).name & " の基本的意味は " & means(i).base & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(i).name & " の当てはまる事柄は " & means(i).thing & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(19 + Math.Floor(asc / 30)).name & " の基本的意味は " & means(19 + Math.Floor(asc / 30)).base & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & means(19 + Math.Floor(asc / 30)).name & " の当てはまる事柄は " & means(19 + Math.Floor(asc / 30)).thing & vbCrLf
            f.TextBox1.Text = f.TextBox1.Text & "この組み合わせのキーワードは " & means(i).word(0, Math.Floor(asc / 30)) & vbCrLf & vbCrLf
        Next
        '各星のハウス情報記録
        For i As Integer = 1 To 14
            For j As Integer = 0 To 11
                bl = False
                min = planets(1, 0).m_hs(j)
                If j = 11 Then
                    max = planets(1, 0).m_hs(0)
                Else
                    max = planets(1, 0).m_hs(j + 1)
                End If
                dif = max - min
                If dif < 0 Then
                    dif += 360
                    bl = True
                End If
                asc = planets(1, i).m_el
                If bl Then If asc < max Then asc += 360
                ' Same inclusive test as the outer pass, with cusps taken from planets(1, 0).
                If min <= asc And asc <= min + dif Then
                    ho(i - 1) = j
                    Exit For
                End If
            Next
        Next
        'ハウスの情報表示
        For i As Integer = 0 To 11 'ハウス
            f.TextBox1.Text = f.TextBox1.Text & "第" & String.Format("{0}", i + 1) & "ハウス には " & vbCrLf
            For j As Integer = 1 To 14
                If ho(j - 1) = i Then f.TextBox1.Text = f.TextBox1.Text & means(j).name & ","
            Next
            f.TextBox1.Text = f.TextBox1.Text & vbCrLf & "があります" & vbCrLf & "キーワードは "
            For j As Integer = 1 To 14
                If ho(j - 1) = i Then f.TextBox1.Text = f.TextBox1.Text & means(j).word(1, i) & ","
            Next
            f.TextBox1.Text = f.TextBox1.Text & " です" & vbCrLf & vbCrLf
        Next

    End Sub

    ''' <summary>
    ''' Fills row y of planets from PlanetData.txt, one Planet per data line, stopping once the line
    ''' for id z is stored. Each Planet gets the days between dat and the line's own epoch, minus
    ''' add. That lets the same file serve both charts and every animation step.
    ''' </summary>
    Private Sub PlanetInit(z As Integer, y As Integer, dat As Date, add As Double)

        'z:読み込む最後の添え字
        'y:第1引数添え字
        'dat:経過時間計算用基点日付
        'PlanetData.txtを読み込んでPlanetを初期化
        '必要ならば経過した時間を計算

        Dim fn As String = "PlanetData.txt"
        Dim sr As System.IO.StreamReader
        ' The file is decoded as Shift-JIS text.
        Dim enc As System.Text.Encoding =
              System.Text.Encoding.GetEncoding("Shift-JIS")
        'StreamReader の新しいインスタンスを生成する
        sr = New System.IO.StreamReader(fn, enc)
        '最後まで読み込む
        Dim line As String
        Dim st() As String
        Dim id As Integer
        Dim n As Integer
        Dim nam As String
        Dim rot As Integer
        Dim year0, month0, day0, hour0, minute0, second0 As Integer
        Dim mc, d, e, i, node, peri, med, an, per, a, mo, yr As Double
        Dim elapsed As Double

        Dim c As Char()
        Dim tm As Date

        id = 0
        ' Rows are numbered only by data lines, so comment lines can sit anywhere without shifting
        ' the indices.
        Do While Not sr.EndOfStream
            line = sr.ReadLine()
            ' Fields are comma-separated, and every tab and space is then removed from each field,
            ' so padding can be used for alignment.
            st = line.Split(",")
            For n = 0 To st.Length - 1
                c = New Char() {ControlChars.Tab, " "}
                For Each tmpChar As Char In c
                    st(n) = st(n).Replace(tmpChar.ToString(), "")
                Next
            Next
            ' A line whose first character is # is skipped without advancing id.
            If st(0)(0).ToString <> "#" Then
                nam = st(0)
                ' Fields 1–7 are parsed as integers and 8–19 as doubles. A line with fewer than 20
                ' fields, or a text that is not a number, makes Parse throw.
                rot = Integer.Parse(st(1))
                year0 = Integer.Parse(st(2))
                month0 = Integer.Parse(st(3))
                day0 = Integer.Parse(st(4))
                hour0 = Integer.Parse(st(5))
                minute0 = Integer.Parse(st(6))
                second0 = Integer.Parse(st(7))

                mc = Double.Parse(st(8))
                d = Double.Parse(st(9))
                e = Double.Parse(st(10))
                i = Double.Parse(st(11))
                node = Double.Parse(st(12))
                peri = Double.Parse(st(13))
                med = Double.Parse(st(14))
                an = Double.Parse(st(15))
                per = Double.Parse(st(16))
                a = Double.Parse(st(17))
                mo = Double.Parse(st(18))
                yr = Double.Parse(st(19))

                ' Fields 2–7 form the epoch tm of the line.
                tm = New DateTime(year0, month0, day0, hour0, minute0, second0)
                ' Days from the epoch to dat, minus add (the longitude day fraction), e.g. dat ten
                ' days after tm with add 0.375 gives 9.625.
                elapsed = (dat - tm).TotalDays - add

                ' Row 0 is built from its own fields, and every later row is given planets(y, 0),
                ' so the first data line must be row 0. Row 2 uses only rot, elapsed and tm. Rows
                ' 16–20 pass id - 16 (0–4) as a selector, and rows 21 and up pass field 10.
                If id = 0 Then '地球の初期化
                    planets(y, id) = New Planet(rot, elapsed, tm, mc, d, e, i, node, peri, med, an, per, a, mo, yr)
                ElseIf id = 2 Then 'Moonの初期化
                    planets(y, id) = New Planet(rot, elapsed, tm, 0, planets(y, 0), True)
                ElseIf id < 16 Then '惑星の初期化

                    planets(y, id) = New Planet(rot, elapsed, tm, mc, d, e, i, node, peri, med, an, per, a, mo, yr, planets(y, 0))
                ElseIf id < 21 Then 'Asc Mc Vx Ant
                    planets(y, id) = New Planet(rot, elapsed, tm, id - 16, planets(y, 0))
                Else
                    planets(y, id) = New Planet(rot, elapsed, tm, e, planets(y, 0))

                End If

                ' With z = 32 the loop ends after row 32, the last slot of planets, and any
                ' further lines are not read.
                If id = z Then Exit Do
                id += 1
            End If
        Loop

        sr.Close()

    End Sub

    ''' <summary>
    ''' Converts polar (r, th in radians) into offsets from the wheel centre, mirrored horizontally:
    ''' x = -r cos th, y = r sin th. Because screen y points down, 0° lies left of centre, 90°
    ''' below, 180° right and 270° above, so longitude runs counter-clockwise. Callers add 240 to
    ''' both coordinates.
    ''' </summary>
    Private Function CirclePnt(r As Double, th As Double) As Vector

        Dim v As New Vector(2)

        '左右逆
        v.x(0) = -r * Math.Cos(-th)
        v.x(1) = -r * Math.Sin(-th)

        CirclePnt = v

    End Function

    ''' <summary>
    ''' Renders the whole chart into a fresh bitmap and shows it in PictureBoxHS. sw True selects
    ''' the single-chart layout; False selects the double one with the cross-chart grid.
    ''' </summary>
    Private Sub DrawMount(sw As Boolean)

        ' The bitmap takes the picture box size, so Make sets PictureBoxHS.Size before the first
        ' call.
        Dim bmp As New Bitmap(PictureBoxHS.Width, PictureBoxHS.Height) 'Bitmapオブジェクトを作成
        Dim gPic As Graphics = Graphics.FromImage(bmp) 'Graphicsオブジェクトを作成
        ' The white fill covers the tallest layout, 541×1440, whatever the bitmap size.
        gPic.FillRectangle(Brushes.White, 0, 0, 541, 1440)

        If sw = True Then
            DrawMountSingle(gPic)
        Else
            DrawMountDouble(gPic)
        End If

        ' The Graphics is released before the bitmap is handed to the picture box.
        gPic.Dispose()

        ' Each call makes a new bitmap; PictureBoxHS and chartBitmap both refer to it, and the
        ' one shown before is released.
        Dim old As Image = PictureBoxHS.Image
        PictureBoxHS.Image = bmp '表示
        Me.chartBitmap = bmp
        If old IsNot Nothing Then old.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a longitude as the degree within its sign, then the sign icon, then Floor of the
    ''' fractional part × 100. For example, 125.5 prints 5, icon slot 25 and 50. n is the entry
    ''' index used for the retrograde mark, and b chooses the side and the chart.
    ''' </summary>
    Private Sub DrawDeg(deg As Double, x As Integer, y As Integer, n As Integer, b As Boolean, gPic As Graphics, fnt As Font, imageAttr As Imaging.ImageAttributes)

        Dim str As String
        Dim sformat As New StringFormat()
        Dim sz As SizeF
        Dim rec As Rectangle
        Dim sz1 As SizeF


        ' b True is the inner-chart layout, with text shifted 5 px right; False shifts it 5 px
        ' left.
        If b Then
            x += 5
        Else
            x -= 5
        End If

        str = String.Format("{0}", Math.Floor(deg Mod 30))
        sz = gPic.MeasureString(str, fnt, 1000, sformat)
        gPic.DrawString(str, fnt, Brushes.Black, x, y)
        ' The 20×20 sign icon is placed just after the degree text, at a position taken from the
        ' measured text width.
        rec = New Rectangle(x + sz.Width - 4, y - 4, 20, 20)
        gPic.DrawImage(tip(21 + Math.Floor(deg / 30)), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, imageAttr)
        ' The fraction is shown as hundredths of a degree, not minutes of arc, e.g. .5 prints 50.
        str = String.Format("{0}", Math.Floor((deg - Math.Floor(deg)) * 100))
        sz1 = gPic.MeasureString(str, fnt, 1000, sformat)
        gPic.DrawString(str, fnt, Brushes.Black, x + sz.Width + 20 - 6, y)

        ' n of 19 or 20 means the Asc or MC, which are not checked for retrograde; 18 and below
        ' are bodies.
        If 18 < n Then Exit Sub

        'R
        If b Then
            ' For the inner chart, R goes to the left of the text; for the outer chart, R goes
            ' after the fraction.
            If planets(1, n).m_rev Then 'Retrograde
                str = "R"
                sz = gPic.MeasureString(str, fnt, 1000, sformat)
                gPic.DrawString(str, fnt, Brushes.Black, x - sz.Width, y)
            End If
        Else
            If planets(0, n).m_rev Then 'Retrograde
                str = "R"
                gPic.DrawString(str, fnt, Brushes.Black, x + sz.Width + sz1.Width + 20 - 6, y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws one chart: the wheel (signs, ticks, house cusps, Asc/MC and body icons), the date and
    ''' Asc/MC labels, and the triangular aspect grid from asp(0, ...). Every wheel point is a
    ''' CirclePnt offset shifted to the centre (240, 240).
    ''' </summary>
    Private Sub DrawMountSingle(gPic As Graphics)

        Dim colorLow As Color
        Dim colorHigh As Color
        Dim ia As Imaging.ImageAttributes
        Dim i As Integer
        Dim j As Integer

        ' Rings of radius about 240, 200 and 160 around (240, 240). Signs sit in the 200–240 band,
        ' house numbers in the same band, and bodies inside 160.
        gPic.DrawEllipse(Pens.Gray, 0, 0, 479, 479) '恒星黄道帯円
        gPic.DrawEllipse(Pens.Gray, 40, 40, 399, 399) '惑星黄道帯円
        gPic.DrawEllipse(Pens.Gray, 80, 80, 319, 319)

        ' v stays at the origin and is the inner end of each sign boundary line.
        Dim v As New Vector(2)

        v.x(0) = 0
        v.x(1) = 0

        Dim v1 As Vector
        Dim v2 As Vector
        Dim v0 As Vector

        Dim r As Rectangle

        For index As Integer = 0 To 11
            ' Sign boundary every 30°, from the centre out to radius 200.
            v1 = CirclePnt(200, 30 * index * CNST_DR)

            gPic.DrawLine(Pens.Gray, CInt(v.x(0)) + 240, CInt(v.x(1)) + 240, CInt(v1.x(0)) + 240, CInt(v1.x(1)) + 240) '恒星黄道帯円を分割する線

            ' For j = 1 and 2 this draws 8 px ticks at 10° and 20° and 4 px ticks at 5° and 15°
            ' inside each sign.
            For j = 1 To 2 '1行を裁断小線
                v0 = CirclePnt(160, (30 * index + 10 * j) * CNST_DR)
                v2 = CirclePnt(168, (30 * index + 10 * j) * CNST_DR)
                gPic.DrawLine(Pens.Gray, CInt(v0.x(0)) + 240, CInt(v0.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)
                v0 = CirclePnt(160, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
                v2 = CirclePnt(164, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
                gPic.DrawLine(Pens.Gray, CInt(v0.x(0)) + 240, CInt(v0.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)
            Next
            ' After the loop j is 3, so 5 * (3*2 - 1) = 25 gives the last 4 px tick at 25°.
            v0 = CirclePnt(160, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
            v2 = CirclePnt(164, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
            gPic.DrawLine(Pens.Gray, CInt(v0.x(0)) + 240, CInt(v0.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)

            '星座
            v0 = CirclePnt(180, planets(0, index + 21).m_el * CNST_DR)

            '透過色に したい色ピンク
            colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
            '透過色（再描画用） 透過色にしたい色ピンク
            colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
            ' Pixels from (245,0,245) to (255,0,255) are made transparent, so icons drawn on a
            ' magenta background blend into the chart.
            ia = New Imaging.ImageAttributes
            ia.SetColorKey(colorLow, colorHigh, System.Drawing.Imaging.ColorAdjustType.Default)
            '星座の絵描きなおし
            r = New Rectangle(CInt(v0.x(0)) - 16 + 240, CInt(v0.x(1)) - 16 + 240, 32, 32)
            ' Sign icon, 32×32, centred at radius 180 at the longitude held in planets(0, index +
            ' 21).
            gPic.DrawImage(tip(21 + index), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        Next

        Dim fnt As New Font("MS UI Gothic", 10)
        Dim v00 As Vector
        Dim v11 As Vector

        'number
        For i = 0 To 11

            ' Cyan cusp line across the sign band, from radius 240 to 200.
            v1 = CirclePnt(240, planets(0, 0).m_hs(i) * CNST_DR)
            v2 = CirclePnt(200, planets(0, 0).m_hs(i) * CNST_DR)
            gPic.DrawLine(Pens.Cyan, CInt(v1.x(0)) + 240, CInt(v1.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)

            Dim rad As Double
            ' The house number goes at the midpoint between cusp i and the next cusp, with cusp 11
            ' wrapping to cusp 0. When the span crosses 0°, the plain average lands on the
            ' opposite side, so 180 is added: cusps 350 and 20 give 185, then 365 Mod 360 = 5.
            If i = 11 Then
                rad = (planets(0, 0).m_hs(0) - planets(0, 0).m_hs(i)) / 2 + planets(0, 0).m_hs(i)

                If planets(0, 0).m_hs(0) < 180 And 180 < planets(0, 0).m_hs(i) Then
                    rad = (rad + 180) Mod 360
                End If
                If rad < 0 Then rad = rad + 360
                v00 = CirclePnt(220, rad * CNST_DR)
            Else
                rad = (planets(0, 0).m_hs(i + 1) - planets(0, 0).m_hs(i)) / 2 + planets(0, 0).m_hs(i)
                If planets(0, 0).m_hs(i + 1) < 180 And 180 < planets(0, 0).m_hs(i) Then
                    rad = (rad + 180) Mod 360
                End If
                If rad < 0 Then rad = rad + 360
                v00 = CirclePnt(220, rad * CNST_DR)
            End If
            ' The text origin is moved 5 px up and left to roughly centre the number at radius
            ' 220.
            gPic.DrawString(String.Format("{0}", i + 1), fnt, Brushes.Black, CInt(v00.x(0)) - 5 + 240, CInt(v00.x(1)) - 5 + 240)

        Next

        'ASC Mc
        v11 = CirclePnt(220, planets(0, 0).m_hs(0) * CNST_DR)

        colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
        '透過色（再描画用） 透過色にしたい色ピンク
        colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
        ia = New Imaging.ImageAttributes
        ia.SetColorKey(colorLow, colorHigh, Imaging.ColorAdjustType.Default)
        'ASC
        r = New Rectangle(CInt(v11.x(0)) - 16 + 240, CInt(v11.x(1)) - 16 + 240, 32, 32)
        ' Asc icon at cusp 0 and, next, the MC icon at cusp 9, both at radius 220.
        gPic.DrawImage(tip(19), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        v11 = CirclePnt(220, planets(0, 0).m_hs(9) * CNST_DR)
        'MC
        r = New Rectangle(CInt(v11.x(0)) - 16 + 240, CInt(v11.x(1)) - 16 + 240, 32, 32)
        gPic.DrawImage(tip(20), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        ' Bodies 1–18 are drawn at radius 140. Each earlier body within 10° moves this one 20 px
        ' further in, e.g. the third of three bodies within 10° goes to radius 100.
        For j = 1 To 18

            Dim de As Double = 0

            For k As Integer = 1 To j - 1
                ' Only earlier bodies are counted, so the first body of a cluster stays at radius
                ' 140.
                If Not j = k And planets(0, k).m_el - 10 < planets(0, j).m_el And planets(0, j).m_el < planets(0, k).m_el + 10 Then
                    de -= 20
                End If
            Next

            v00 = CirclePnt(140 + de, planets(0, j).m_el * CNST_DR)

            colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
            '透過色（再描画用） 透過色にしたい色ピンク
            colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
            ia = New Imaging.ImageAttributes()
            ia.SetColorKey(colorLow, colorHigh, Imaging.ColorAdjustType.Default)
            ' Icons are 32×32 and centred on the point, hence the -16.
            r = New Rectangle(CInt(v00.x(0)) - 16 + 240, CInt(v00.x(1)) - 16 + 240, 32, 32)
            gPic.DrawImage(tip(j), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        Next

        '---------- 経過時間と経度を記入

        Dim dt2 As New Date(dat1.Year, dat1.Month, dat1.Day, dat1.Hour, dat1.Minute, dat1.Second)
        Dim dtm As Double
        Dim hora As Double
        Dim minu As Double
        Dim seco As Double
        Dim cusp As Double
        Dim str As String
        Dim stringf As New StringFormat
        Dim sz As SizeF


        gPic.DrawString("Outer Circle", fnt, Brushes.Black, 0, 470)

        ' Longitude offset as hh:mm:ss, (longitude1 Mod 180)/360 of a day, e.g. 135 → 0.375 →
        ' 09:00:00.
        dtm = (longitude1 Mod 180) / 360
        hora = Math.Truncate(dtm * 24)
        minu = Math.Truncate(dtm * 24 * 60) Mod 60
        seco = Math.Truncate(dtm * 24 * 60 * 60) Mod 60
        ' A negative longitude gives negative parts, which are negated and printed after +; a
        ' positive one prints after -, e.g. -75 gives + 05:00:00.
        If hora < 0 Or minu < 0 Or seco < 0 Then
            gPic.DrawString(dt2.AddSeconds(time) & String.Format(" + {0:00}:{1:00}:{2:00}", -hora, -minu, -seco), fnt, Brushes.Black, 0, 480)
        Else
            gPic.DrawString(dt2.AddSeconds(time) & String.Format(" - {0:00}:{1:00}:{2:00}", hora, minu, seco), fnt, Brushes.Black, 0, 480)
        End If

        cusp = planets(0, 0).m_hs(0)
        str = "Asc = "
        sz = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 0, 495)
        ' n = 19 and 20 keep DrawDeg from looking up a retrograde flag for the Asc and MC.
        DrawDeg(cusp, sz.Width, 495, 19, False, gPic, fnt, ia)

        cusp = planets(0, 0).m_hs(9)
        str = "Mc = "
        sz = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 0, 515)
        DrawDeg(cusp, sz.Width, 515, 20, False, gPic, fnt, ia)

        '---------- クロスしたところを塗る
        For i = 0 To 19
            ' Only pairs with j > i are filled, giving a lower-left triangle. Cell (i, j) sits at
            ' x = 20i, y = 930 - (20 - j)*20 = 530 + 20j, so row j lines up with the diagonal
            ' label of entry j drawn below.
            For j = i To 19
                If i = j Then Continue For
                If Not asp(0, i, j) = 0 Then
                    Dim rec As New Rectangle(i * 20, 930 - (20 - j) * 20, 20, 20)
                    ' brs is indexed by the code directly, so code 7 (close square) fills with the
                    ' deep shade in slot 7.
                    gPic.FillRectangle(brs(asp(0, i, j)), rec)

                End If
            Next
        Next

        '---------- クロスの十字で分割して四角形を描く
        For i = 0 To 19
            ' Grid lines are drawn after the fill so they stay visible. For i > 0 there is a
            ' vertical line from the diagonal down to y = 930 and a horizontal line from x = 0 to
            ' the diagonal.
            If i = 0 Then
                gPic.DrawLine(Pens.Gray, 0, 550, 0, 930)
                gPic.DrawLine(Pens.Gray, 0, 930, 380, 930)

            Else
                gPic.DrawLine(Pens.Gray, i * 20, 930 - (20 - i) * 20, i * 20, 930)
                gPic.DrawLine(Pens.Gray, 0, 930 - (20 - i) * 20, i * 20, 930 - (20 - i) * 20)

            End If
        Next

        '---------- 惑星とアスペクトを描く
        Dim n As Integer
        Dim dg As Double

        n = 0
        For i = 1 To 18 'ドラゴンヘッドドラゴンテイルまで
            ' Diagonal labels: entry n at (20n, 530 + 20n), the icon first and its degree text 25
            ' px to the right.
            r = New Rectangle(n * 20, 530 + n * 20, 20, 20)
            gPic.DrawImage(tip(i), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
            dg = planets(0, i).m_el

            DrawDeg(dg, 25 + n * 20, 535 + n * 20, i, False, gPic, fnt, ia)

            n += 1
        Next
        ' After the loop i is 19, so this draws the Asc icon tip(19) with cusp 0; i then steps to
        ' 20 for the MC with cusp 9.
        r = New Rectangle(n * 20, 530 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
        cusp = planets(0, 0).m_hs(0)

        DrawDeg(cusp, 25 + n * 20, 535 + n * 20, i, False, gPic, fnt, ia)

        n += 1
        i += 1
        r = New Rectangle(n * 20, 530 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
        cusp = planets(0, 0).m_hs(9)

        DrawDeg(cusp, 25 + n * 20, 535 + n * 20, i, False, gPic, fnt, ia)

        n += 1
        i += 1
        ' Aspect symbols come last so they sit on top of the fill and the grid lines.
        For i1 As Integer = 0 To 19
            For j = i1 To 19
                If i1 = j Then Continue For
                If Not asp(0, i1, j) = 0 Then
                    Dim rec As New Rectangle(i1 * 20, 930 - (20 - j) * 20, 20, 20)
                    ' Floor(code / 2) + 32 selects slots 33–42, e.g. code 11 (close opposition)
                    ' gives 37.
                    gPic.DrawImage(tip(Math.Floor(asp(0, i1, j) / 2) + 32), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

                End If
            Next
        Next

        '---------- 塗り終わり

        fnt.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the outer chart (planets row 0) and the inner chart (row 1) on one wheel, each with
    ''' its own aspect triangle, plus a 20×20 cross grid from asp2. The outer wheel uses radii 240
    ''' down to 140 and the inner one 100 down to about 60. The grids fill the area below.
    ''' </summary>
    Private Sub DrawMountDouble(gPic As Graphics)

        Dim colorLow As Color
        Dim colorHigh As Color
        Dim ia As Imaging.ImageAttributes
        Dim i As Integer
        Dim j As Integer

        gPic.DrawEllipse(Pens.Gray, 0, 0, 479, 479) '恒星黄道帯円
        gPic.DrawEllipse(Pens.Gray, 40, 40, 399, 399) '惑星黄道帯円
        gPic.DrawEllipse(Pens.Gray, 80, 80, 319, 319)
        ' Extra rings of radius about 100 and 80 hold the inner chart's cusps and ticks.
        gPic.DrawEllipse(Pens.Gray, 140, 140, 199, 199) '惑星黄道帯円
        gPic.DrawEllipse(Pens.Gray, 160, 160, 159, 159)

        Dim v As New Vector(2)

        v.x(0) = 0
        v.x(1) = 0

        Dim v1 As Vector
        Dim v2 As Vector
        Dim v0 As Vector

        Dim m As Integer
        ' m = 0 draws the outer ticks plus the sign lines and icons; m = 1 draws only the ticks,
        ' moved 80 px inward.
        For m = 0 To 1
            For index As Integer = 0 To 11

                If m = 0 Then
                    v1 = CirclePnt(200, 30 * index * CNST_DR)
                    gPic.DrawLine(Pens.Gray, CInt(v.x(0)) + 240, CInt(v.x(1)) + 240, CInt(v1.x(0)) + 240, CInt(v1.x(1)) + 240) '恒星黄道帯円を分割する線

                    '星座
                    v0 = CirclePnt(180, planets(0, index + 21).m_el * CNST_DR)

                    '透過色に したい色ピンク
                    colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
                    '透過色（再描画用） 透過色にしたい色ピンク
                    colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
                    ia = New Imaging.ImageAttributes()
                    ia.SetColorKey(colorLow, colorHigh, Imaging.ColorAdjustType.Default)
                    '星座の絵描きなおし
                    Dim r As Rectangle = New Rectangle(CInt(v0.x(0)) - 16 + 240, CInt(v0.x(1)) - 16 + 240, 32, 32)
                    gPic.DrawImage(tip(21 + index), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

                End If

                For j = 1 To 2 '1行を裁断小線
                    ' Ticks start at 160 px for the outer chart and 80 px for the inner one; after
                    ' the loop j = 3 gives the 25° tick.
                    v0 = CirclePnt(160 - m * 80, (30 * index + 10 * j) * CNST_DR)
                    v2 = CirclePnt(168 - m * 80, (30 * index + 10 * j) * CNST_DR)
                    gPic.DrawLine(Pens.Gray, CInt(v0.x(0)) + 240, CInt(v0.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)
                    '2行を裁断小線
                    v0 = CirclePnt(160 - m * 80, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
                    v2 = CirclePnt(164 - m * 80, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
                    gPic.DrawLine(Pens.Gray, CInt(v0.x(0)) + 240, CInt(v0.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)
                Next
                v0 = CirclePnt(160 - m * 80, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
                v2 = CirclePnt(164 - m * 80, (30 * index + 5 * (j * 2 - 1)) * CNST_DR)
                gPic.DrawLine(Pens.Gray, CInt(v0.x(0)) + 240, CInt(v0.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)
            Next
        Next

        For m = 0 To 1
            ' One font per chart pass, disposed at the end of that pass.
            Dim mf10 As New Font("MS UI Gothic", 10)
            Dim v00 As Vector
            Dim v11 As Vector

            'number
            For i = 0 To 11

                ' Cusp lines run from 240 to 200 for the outer chart and from 100 to 80 for the
                ' inner one; the numbers go at 220 and 90.
                v1 = CirclePnt(240 - m * 140, planets(m, 0).m_hs(i) * CNST_DR)
                v2 = CirclePnt(200 - m * 120, planets(m, 0).m_hs(i) * CNST_DR)

                gPic.DrawLine(Pens.Cyan, CInt(v1.x(0)) + 240, CInt(v1.x(1)) + 240, CInt(v2.x(0)) + 240, CInt(v2.x(1)) + 240)

                Dim rad As Double
                If i = 11 Then
                    ' Same wrap correction as in DrawMountSingle: when the next cusp is below 180
                    ' and this one above it, the average is turned by 180.
                    rad = (planets(m, 0).m_hs(0) - planets(m, 0).m_hs(i)) / 2 + planets(m, 0).m_hs(i)

                    If planets(m, 0).m_hs(0) < 180 And 180 < planets(m, 0).m_hs(i) Then
                        rad = (rad + 180) Mod 360
                    End If

                    If rad < 0 Then rad += 360
                    v00 = CirclePnt(220 - m * 130, rad * CNST_DR)
                Else
                    rad = (planets(m, 0).m_hs(i + 1) - planets(m, 0).m_hs(i)) / 2 + planets(m, 0).m_hs(i)
                    If planets(m, 0).m_hs(i + 1) < 180 And 180 < planets(m, 0).m_hs(i) Then
                        rad = (rad + 180) Mod 360
                    End If
                    If rad < 0 Then rad += 360
                    v00 = CirclePnt(220 - m * 130, rad * CNST_DR)
                End If
                gPic.DrawString(String.Format("{0}", i + 1), mf10, Brushes.Black, CInt(v00.x(0)) - 5 + 240, CInt(v00.x(1)) - 5 + 240)
            Next

            'ASC Mc

            v11 = CirclePnt(220 - m * 130, planets(m, 0).m_hs(0) * CNST_DR)
            colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
            '透過色（再描画用） 透過色にしたい色ピンク
            colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
            ia = New Imaging.ImageAttributes()
            ia.SetColorKey(colorLow, colorHigh, Imaging.ColorAdjustType.Default)
            'ASC
            Dim r As Rectangle = New Rectangle(CInt(v11.x(0)) - 16 + 240, CInt(v11.x(1)) - 16 + 240, 32, 32)
            ' Asc and MC icons for each chart, at radius 220 (outer) or 90 (inner).
            gPic.DrawImage(tip(19), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

            v11 = CirclePnt(220 - m * 130, planets(m, 0).m_hs(9) * CNST_DR)
            'MC
            r = New Rectangle(CInt(v11.x(0)) - 16 + 240, CInt(v11.x(1)) - 16 + 240, 32, 32)
            gPic.DrawImage(tip(20), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

            mf10.Dispose()

        Next

        For m = 0 To 1

            For j = 1 To 18

                Dim de As Double = 0

                For k As Integer = 1 To j - 1
                    ' Bodies move inward 15 px per earlier body within 10°, less than the 20 px of
                    ' the single layout, to fit the narrower bands.
                    If Not j = k And planets(m, k).m_el - 10 < planets(m, j).m_el And planets(m, j).m_el < planets(m, k).m_el + 10 Then
                        de -= 15
                    End If
                Next

                ' Base radius is 140 for the outer chart and 60 for the inner one.
                Dim v00 As Vector = CirclePnt(140 + de - m * 80, planets(m, j).m_el * CNST_DR)

                colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
                '透過色（再描画用） 透過色にしたい色ピンク
                colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
                ia = New Imaging.ImageAttributes()
                ia.SetColorKey(colorLow, colorHigh, Imaging.ColorAdjustType.Default)

                Dim r As New Rectangle(CInt(v00.x(0)) - 16 + 240, CInt(v00.x(1)) - 16 + 240, 32, 32)
                gPic.DrawImage(tip(j), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

            Next

        Next

        '---------- 経過時間と経度を記入

        colorLow = System.Drawing.Color.FromArgb(245, 0, 245)
        '透過色（再描画用） 透過色にしたい色ピンク
        colorHigh = System.Drawing.Color.FromArgb(255, 0, 255)
        ' A single ImageAttributes with the magenta key serves all the grid icons below.
        ia = New Imaging.ImageAttributes()
        ia.SetColorKey(colorLow, colorHigh, Imaging.ColorAdjustType.Default)

        ' dt2 copies dat1 to whole seconds for the outer label.
        Dim dt2 As New Date(dat1.Year, dat1.Month, dat1.Day, dat1.Hour, dat1.Minute, dat1.Second)
        Dim fnt As Font
        Dim dtm As Double
        Dim hora As Double
        Dim minu As Double
        Dim seco As Double
        Dim cusp As Double
        Dim str As String
        Dim stringf As New StringFormat
        Dim sz As SizeF
        Dim rec As Rectangle
        Dim sz1 As SizeF
        Dim sz2 As SizeF


        fnt = New Font("MS UI Gothic", 10)
        gPic.DrawString("Outer Circle", fnt, Brushes.Black, 0, 470)

        ' Outer label, formatted the same way as in DrawMountSingle and printed after dat1 plus
        ' time.
        dtm = (longitude1 Mod 180) / 360
        hora = Math.Truncate(dtm * 24)
        minu = Math.Truncate(dtm * 24 * 60) Mod 60
        seco = Math.Truncate(dtm * 24 * 60 * 60) Mod 60
        If hora < 0 Or minu < 0 Or seco < 0 Then
            gPic.DrawString(dt2.AddSeconds(time) & String.Format(" + {0:00}:{1:00}:{2:00}", -hora, -minu, -seco), fnt, Brushes.Black, 0, 480)
        Else
            gPic.DrawString(dt2.AddSeconds(time) & String.Format(" - {0:00}:{1:00}:{2:00}", hora, minu, seco), fnt, Brushes.Black, 0, 480)
        End If

        cusp = planets(0, 0).m_hs(0)
        str = "Asc = "
        sz = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 0, 495)
        DrawDeg(cusp, sz.Width, 495, 19, False, gPic, fnt, ia)

        cusp = planets(0, 0).m_hs(9)
        str = "Mc = "
        sz = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 0, 515)
        DrawDeg(cusp, sz.Width, 515, 20, False, gPic, fnt, ia)

        ' The inner label uses longitude2 and dat2 without time, because the animation never moves
        ' the inner chart. The text is right-aligned to x = 540.
        dtm = (longitude2 Mod 180) / 360
        hora = Math.Truncate(dtm * 24)
        minu = Math.Truncate(dtm * 24 * 60) Mod 60
        seco = Math.Truncate(dtm * 24 * 60 * 60) Mod 60
        str = "Inner Circle"
        sz2 = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 540 - sz2.Width, 470)
        If hora < 0 Or minu < 0 Or seco < 0 Then
            str = dat2.ToString + String.Format(" + {0:00}:{1:00}:{2:00}", -hora, -minu, -seco)
            sz2 = gPic.MeasureString(str, fnt, 1000, stringf)
            gPic.DrawString(str, fnt, Brushes.Black, 540 - sz2.Width, 480)
        Else
            str = dat2.ToString + String.Format(" - {0:00}:{1:00}:{2:00}", hora, minu, seco)
            sz2 = gPic.MeasureString(str, fnt, 1000, stringf)
            gPic.DrawString(str, fnt, Brushes.Black, 540 - sz2.Width, 480)
        End If

        cusp = planets(1, 0).m_hs(0)
        str = "Asc = "
        sz1 = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 490 - sz1.Width, 495)
        ' x = 490 with b True places the inner Asc and MC values to the right of their captions,
        ' which end at x = 490.
        DrawDeg(cusp, 490, 495, 19, True, gPic, fnt, ia)

        cusp = planets(1, 0).m_hs(9)
        str = "Mc = "
        sz1 = gPic.MeasureString(str, fnt, 1000, stringf)
        gPic.DrawString(str, fnt, Brushes.Black, 490 - sz1.Width, 515)
        DrawDeg(cusp, 490, 515, 20, True, gPic, fnt, ia)

        '---------- クロスしたところを塗る
        For i = 0 To 19
            For j = i To 19
                If i = j Then Continue For
                ' Outer triangle in the lower left, as in DrawMountSingle.
                If Not asp(0, i, j) = 0 Then
                    Dim r As Rectangle = New Rectangle(i * 20, 930 - (20 - j) * 20, 20, 20)
                    gPic.FillRectangle(brs(asp(0, i, j)), r)

                End If
            Next
        Next

        '---------- クロスの十字で分割して四角形を描く
        For i = 0 To 19
            If i = 0 Then
                gPic.DrawLine(Pens.Gray, 0, 550, 0, 930)
                gPic.DrawLine(Pens.Gray, 0, 930, 380, 930)

            Else
                gPic.DrawLine(Pens.Gray, i * 20, 930 - (20 - i) * 20, i * 20, 930)
                gPic.DrawLine(Pens.Gray, 0, 930 - (20 - i) * 20, i * 20, 930 - (20 - i) * 20)

            End If
        Next

        '---------- 惑星とアスペクトを描く
        Dim n As Integer
        Dim dg As Double

        n = 0
        For i = 1 To 18 'ドラゴンヘッドドラゴンテイルまで
            Dim r As Rectangle = New Rectangle(n * 20, 530 + n * 20, 20, 20)
            gPic.DrawImage(tip(i), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
            dg = planets(0, i).m_el

            DrawDeg(dg, 25 + n * 20, 535 + n * 20, i, False, gPic, fnt, ia)

            n += 1
        Next
        Dim rec1 As New Rectangle(n * 20, 530 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec1, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
        cusp = planets(0, 0).m_hs(0)

        DrawDeg(cusp, 25 + n * 20, 535 + n * 20, i, False, gPic, fnt, ia)

        n += 1
        i += 1
        rec1 = New Rectangle(n * 20, 530 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec1, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
        cusp = planets(0, 0).m_hs(9)

        DrawDeg(cusp, 25 + n * 20, 535 + n * 20, i, False, gPic, fnt, ia)

        n += 1
        i += 1
        For i1 As Integer = 0 To 19
            For j = i1 To 19
                If i1 = j Then Continue For
                If Not asp(0, i1, j) = 0 Then
                    Dim r As Rectangle = New Rectangle(i1 * 20, 930 - (20 - j) * 20, 20, 20)
                    gPic.DrawImage(tip(Math.Floor(asp(0, i1, j) / 2) + 32), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

                End If
            Next
        Next

        '---------- 塗り終わり

        For i = 0 To 19
            For j = i To 19
                If i = j Then Continue For
                If Not asp(1, i, j) = 0 Then
                    ' Inner triangle mirrored to the top right. Cell (i, j) sits at x = 540 - (20
                    ' - j)*20, y = 530 + 20i, so row i lines up with label i and column 19 ends at
                    ' x = 540.
                    Dim r As Rectangle = New Rectangle(540 - (20 - j) * 20, 530 + i * 20, 20, 20)
                    gPic.FillRectangle(brs(asp(1, i, j)), r)

                End If
            Next

        Next

        For i = 0 To 19
            If i = 0 Then
                ' A border along the right and top edges, then for each i a vertical and a
                ' horizontal line that close off the inner triangle.
                gPic.DrawLine(Pens.Gray, 540, 530, 540, 910)
                gPic.DrawLine(Pens.Gray, 160, 530, 540, 530)

            Else
                gPic.DrawLine(Pens.Gray, 540 - (20 - i) * 20, 530, 540 - (20 - i) * 20, 530 + i * 20)
                gPic.DrawLine(Pens.Gray, 540, 530 + i * 20, 540 - (20 - i) * 20, 530 + i * 20)

            End If
        Next

        n = 0
        For i = 1 To 18 'ドラゴンヘッドドラゴンテイルまで
            ' Inner labels share the outer labels' diagonal; with b True the degree text starts 45
            ' px to the left of the icon.
            rec = New Rectangle(540 - (20 - n) * 20, 530 + n * 20, 20, 20)
            gPic.DrawImage(tip(i), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
            dg = planets(1, i).m_el
            DrawDeg(dg, 540 - (20 - n) * 20 - 50, 535 + n * 20, i, True, gPic, fnt, ia)

            n += 1
        Next
        ' i is 19 and then 20 here, as for the outer labels, giving the inner Asc and MC.
        rec = New Rectangle(540 - (20 - n) * 20, 530 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
        cusp = planets(1, 0).m_hs(0)

        DrawDeg(cusp, 540 - (20 - n) * 20 - 50, 535 + n * 20, i, True, gPic, fnt, ia)
        n += 1
        i += 1

        rec = New Rectangle(540 - (20 - n) * 20, 530 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
        cusp = planets(1, 0).m_hs(9)

        DrawDeg(cusp, 540 - (20 - n) * 20 - 50, 535 + n * 20, i, True, gPic, fnt, ia)
        n += 1
        i += 1

        '---------- 塗り終わり

        For i1 As Integer = 0 To 19
            For j = i1 To 19
                If i1 = j Then Continue For
                If Not asp(1, i1, j) = 0 Then
                    Dim r As Rectangle = New Rectangle(540 - (20 - j) * 20, 530 + i1 * 20, 20, 20)
                    ' Inner aspect symbols over the inner fill, with the same code-to-slot rule.
                    gPic.DrawImage(tip(Math.Floor(asp(1, i1, j) / 2) + 32), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

                End If
            Next
        Next

        '----- Chemistry -----
        gPic.DrawString("Chemistry of Outer Circle and Inner Circle", fnt, Brushes.Black, 0, 950)
        ' In the cross grid, rows are outer entries and columns are inner entries.
        gPic.DrawString("Outer Circle ＼ Inner Circle", fnt, Brushes.Black, 0, 970)

        '---------- 塗り 並列比較
        For i = 0 To 19
            For j = 0 To 19
                If Not asp2(j, i) = 0 Then
                    ' asp2(j, i) has the outer entry first, so column i is inner entry i at x =
                    ' 20i + 20 and row j is outer entry j at y = 1010 + 20j.
                    Dim r As Rectangle = New Rectangle(i * 20 + 20, 1410 - (20 - j) * 20, 20, 20)
                    gPic.FillRectangle(brs(asp2(j, i)), r)
                End If
            Next
        Next

        '---------- 塗り終わり

        For i = 0 To 20
            ' 21 lines in each direction bound the 20×20 cells between x 20–420 and y 1010–1410.
            gPic.DrawLine(Pens.Gray, i * 20 + 20, 1010, i * 20 + 20, 1410)

            gPic.DrawLine(Pens.Gray, 20, 1410 - (20 - i) * 20, 420, 1410 - (20 - i) * 20)
        Next

        '---------- 惑星とアスペクトを描く 並列比較
        n = 0
        ' This loop draws headers for entries 1–17 and leaves i = 18 for the last body; 19 and 20
        ' then give the Asc and MC, making 20 headers on each axis.
        For i = 1 To 17

            ' The row header goes in the column at x = 0 and the column header along y = 990.
            rec = New Rectangle(0, 1010 + n * 20, 20, 20)
            gPic.DrawImage(tip(i), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

            rec = New Rectangle(n * 20 + 20, 990, 20, 20)
            gPic.DrawImage(tip(i), rec, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

            n += 1
        Next
        Dim rec11 As New Rectangle(0, 1010 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec11, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        rec11 = New Rectangle(n * 20 + 20, 990, 20, 20)
        gPic.DrawImage(tip(i), rec11, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        n += 1
        i += 1
        rec11 = New Rectangle(0, 1010 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec11, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        rec11 = New Rectangle(n * 20 + 20, 990, 20, 20)
        gPic.DrawImage(tip(i), rec11, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        n += 1
        i += 1
        rec11 = New Rectangle(0, 1010 + n * 20, 20, 20)
        gPic.DrawImage(tip(i), rec11, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        rec11 = New Rectangle(n * 20 + 20, 990, 20, 20)
        gPic.DrawImage(tip(i), rec11, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)

        '---------- 惑星とアスペクトを描く 並列比較

        For i = 0 To 19
            For j = 0 To 19
                If Not asp2(j, i) = 0 Then
                    Dim r As Rectangle = New Rectangle(i * 20 + 20, 1410 - (20 - j) * 20, 20, 20)
                    ' Cross-chart symbols over the fill, with the same Floor(code / 2) + 32 rule.
                    gPic.DrawImage(tip(Math.Floor(asp2(j, i) / 2) + 32), r, 0, 0, 256, 256, GraphicsUnit.Pixel, ia)
                End If
            Next
        Next

        '---------- 塗り終わり

        fnt.Dispose()

    End Sub

    ''' <summary>
    ''' True when body lies within orb of ref plus or minus angle, both in degrees, with the
    ''' separation taken around the circle.
    ''' </summary>
    Private Function InAspect(ref As Double, body As Double, angle As Double, orb As Double) As Boolean

        ' Shortest angular separation, in 0–180. Mod brings the difference into -360..360, adding
        ' 540 makes it positive, then it is wrapped and recentred. Example: body 2, ref 358: -356
        ' + 540 = 184, Mod 360 = 184, minus 180 = 4.
        Dim sep As Double = Math.Abs(((body - ref) Mod 360 + 540) Mod 360 - 180)
        ' Both bounds are inclusive, e.g. angle 90 with orb 2.5 accepts separations from 87.5 to
        ' 92.5.
        Return angle - orb <= sep And sep <= angle + orb

    End Function

    ''' <summary>
    ''' Fills asp for both charts, testing each pair a &lt; b of the 20 entries against every aasp
    ''' angle. Bodies are read from m_el, the Asc from cusp m_hs(0) and the MC from m_hs(9).
    ''' </summary>
    Private Sub aspect()

        ' ReDim resets every code to 0 first, so pairs without an aspect stay 0 and the grids
        ' leave them blank.
        ReDim asp(1, 19, 19)

        For m As Integer = 0 To 1

            For i As Integer = 0 To 19
                For j As Integer = i To 19

                    ' j starts at i, so the first step of each row is the diagonal, which is
                    ' skipped.
                    If i = j Then Continue For

                    ' The branch chooses which longitudes are compared: body–body, body–Asc or
                    ' body–MC for i below 18, and Asc–body or Asc–MC for i = 18.
                    If i < 18 Then
                        If j < 18 Then
                            For k As Integer = 0 To 9
                                ' Aspect test for one pair inside one chart. Indices 0–17 stand
                                ' for bodies 1–18, 18 for the Asc (m_hs(0)) and 19 for the MC
                                ' (m_hs(9)). For each angle k in aasp, the first body must lie
                                ' within half the orb of the second body's longitude plus or minus
                                ' the angle; a hit gives the odd code (k+1)*2+1, a close aspect. A
                                ' hit only within the full orb gives the even code (k+1)*2, a wide
                                ' one. Example: square k = 2, orb 5, second body at 100: a first
                                ' body at 190 falls in 187.5–192.5 and gets 7; one at 194 falls
                                ' only in 185–195 and gets 6. The windows are measured around
                                ' the circle, so 358 and 2 are 4 apart. The loop does not stop,
                                ' so a later k that also matches overwrites the code.
                                If InAspect(planets(m, j + 1).m_el, planets(m, i + 1).m_el, aasp(0, k), aasp(1, k) / 2) Then
                                    asp(m, i, j) = (k + 1) * 2 + 1
                                ElseIf InAspect(planets(m, j + 1).m_el, planets(m, i + 1).m_el, aasp(0, k), aasp(1, k)) Then
                                    asp(m, i, j) = (k + 1) * 2
                                End If
                            Next ' for k
                        ElseIf j = 18 Then 'Asc
                            For k As Integer = 0 To 9
                                ' Body i + 1 against the Asc cusp, with the same close/wide
                                ' coding.
                                If InAspect(planets(m, 0).m_hs(0), planets(m, i + 1).m_el, aasp(0, k), aasp(1, k) / 2) Then
                                    asp(m, i, j) = (k + 1) * 2 + 1
                                ElseIf InAspect(planets(m, 0).m_hs(0), planets(m, i + 1).m_el, aasp(0, k), aasp(1, k)) Then
                                    asp(m, i, j) = (k + 1) * 2
                                End If
                            Next ' for k
                        ElseIf j = 19 Then 'MC
                            ' Body i + 1 against the MC cusp m_hs(9).
                            For k As Integer = 0 To 9
                                If InAspect(planets(m, 0).m_hs(9), planets(m, i + 1).m_el, aasp(0, k), aasp(1, k) / 2) Then
                                    asp(m, i, j) = (k + 1) * 2 + 1
                                ElseIf InAspect(planets(m, 0).m_hs(9), planets(m, i + 1).m_el, aasp(0, k), aasp(1, k)) Then
                                    asp(m, i, j) = (k + 1) * 2
                                End If
                            Next ' for k

                        End If
                    ElseIf i = 18 Then 'Asc
                        If j < 18 Then
                            For k As Integer = 0 To 9
                                ' Here the Asc is the tested entry and body j + 1 is the
                                ' reference.
                                If InAspect(planets(m, j + 1).m_el, planets(m, 0).m_hs(0), aasp(0, k), aasp(1, k) / 2) Then
                                    asp(m, i, j) = (k + 1) * 2 + 1
                                ElseIf InAspect(planets(m, j + 1).m_el, planets(m, 0).m_hs(0), aasp(0, k), aasp(1, k)) Then
                                    asp(m, i, j) = (k + 1) * 2
                                End If
                            Next ' for k
                        ElseIf j = 18 Then 'Asc
                            For k As Integer = 0 To 9
                                If InAspect(planets(m, 0).m_hs(0), planets(m, 0).m_hs(0), aasp(0, k), aasp(1, k) / 2) Then
                                    asp(m, i, j) = (k + 1) * 2 + 1
                                ElseIf InAspect(planets(m, 0).m_hs(0), planets(m, 0).m_hs(0), aasp(0, k), aasp(1, k)) Then
                                    asp(m, i, j) = (k + 1) * 2
                                End If
                            Next ' for k
                        ElseIf j = 19 Then 'MC
                            For k As Integer = 0 To 9
                                ' Asc against MC: cusp 0 tested against cusp 9.
                                If InAspect(planets(m, 0).m_hs(9), planets(m, 0).m_hs(0), aasp(0, k), aasp(1, k) / 2) Then
                                    asp(m, i, j) = (k + 1) * 2 + 1
                                ElseIf InAspect(planets(m, 0).m_hs(9), planets(m, 0).m_hs(0), aasp(0, k), aasp(1, k)) Then
                                    asp(m, i, j) = (k + 1) * 2
                                End If
                            Next ' for k

                        End If
                    ElseIf Not (i > 19) Then
                        Exit For ' for j
                    End If
                Next 'for j
            Next 'for i

        Next 'for m

    End Sub

    ''' <summary>
    ''' Fills asp2 for every outer–inner combination, asp2(outer, inner), with the same 0–19
    ''' numbering and code rule as aspect. The inner longitude is the reference and the outer one
    ''' the tested value. InAspect is symmetric, so this order does not change the result.
    ''' </summary>
    Private Sub aspect2()

        ' No diagonal skip here: the two charts differ, so entry i against entry i is a real pair.
        ReDim asp2(19, 19)

        For i As Integer = 0 To 19
            For j As Integer = 0 To 19

                If i < 18 Then
                    If j < 18 Then
                        For k As Integer = 0 To 9
                            ' Outer body i + 1 against inner body j + 1; as in aspect, a later k
                            ' that also matches overwrites the code.
                            If InAspect(planets(1, j + 1).m_el, planets(0, i + 1).m_el, aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, j + 1).m_el, planets(0, i + 1).m_el, aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k
                    ElseIf j = 18 Then 'Asc
                        For k As Integer = 0 To 9
                            ' Outer body against the inner Asc here, and against the inner MC in
                            ' the next branch.
                            If InAspect(planets(1, 0).m_hs(0), planets(0, i + 1).m_el, aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, 0).m_hs(0), planets(0, i + 1).m_el, aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k
                    ElseIf j = 19 Then 'MC
                        For k As Integer = 0 To 9
                            If InAspect(planets(1, 0).m_hs(9), planets(0, i + 1).m_el, aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, 0).m_hs(9), planets(0, i + 1).m_el, aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k

                    End If
                ElseIf i = 18 Then 'Asc
                    If j < 18 Then
                        For k As Integer = 0 To 9
                            ' Row 18 is the outer Asc tested against each inner entry.
                            If InAspect(planets(1, j + 1).m_el, planets(0, 0).m_hs(0), aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, j + 1).m_el, planets(0, 0).m_hs(0), aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k
                    ElseIf j = 18 Then 'Asc
                        For k As Integer = 0 To 9
                            ' Outer Asc against inner Asc, a real pair in the cross grid.
                            If InAspect(planets(1, 0).m_hs(0), planets(0, 0).m_hs(0), aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, 0).m_hs(0), planets(0, 0).m_hs(0), aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k
                    ElseIf j = 19 Then 'MC
                        For k As Integer = 0 To 9
                            If InAspect(planets(1, 0).m_hs(9), planets(0, 0).m_hs(0), aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, 0).m_hs(9), planets(0, 0).m_hs(0), aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k

                    End If
                ElseIf i = 19 Then 'MC
                    If j < 18 Then
                        For k As Integer = 0 To 9
                            ' Row 19 is the outer MC tested against each inner entry.
                            If InAspect(planets(1, j + 1).m_el, planets(0, 0).m_hs(9), aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, j + 1).m_el, planets(0, 0).m_hs(9), aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k
                    ElseIf j = 18 Then 'Asc
                        For k As Integer = 0 To 9
                            If InAspect(planets(1, 0).m_hs(0), planets(0, 0).m_hs(9), aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, 0).m_hs(0), planets(0, 0).m_hs(9), aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k
                    ElseIf j = 19 Then 'MC
                        For k As Integer = 0 To 9
                            ' Outer MC against inner MC.
                            If InAspect(planets(1, 0).m_hs(9), planets(0, 0).m_hs(9), aasp(0, k), aasp(1, k) / 2) Then
                                asp2(i, j) = (k + 1) * 2 + 1
                            ElseIf InAspect(planets(1, 0).m_hs(9), planets(0, 0).m_hs(9), aasp(0, k), aasp(1, k)) Then
                                asp2(i, j) = (k + 1) * 2
                            End If
                        Next ' for k

                    End If
                End If
            Next 'for j
        Next 'for i

    End Sub

    ''' <summary>
    ''' Asks Form2 for both dates, both longitudes and the chart mode, then rebuilds both charts,
    ''' their aspects and the picture. OK takes the new values. No or Cancel with sw False leaves
    ''' everything as it was, while sw True (the first call) carries on with the current field
    ''' values.
    ''' </summary>
    Private Sub Make(sw As Boolean)

        Dim f As Form2 = New Form2

        ' ダイアログを表示する
        Dim dr As System.Windows.Forms.DialogResult = f.ShowDialog()

        ' ダイアログの結果がOKなら
        If dr = System.Windows.Forms.DialogResult.OK Then
            ' The Form2 getters are read before f.Dispose below.
            dat1 = f.GetDateTime1()
            longitude1 = f.GetLongitude1()
            dat2 = f.GetDateTime2()
            longitude2 = f.GetLongitude2()
            ' GetChart 0 means the double chart; any other value means the single one.
            chart = Not (f.GetChart = 0)
            ' ダイアログの結果がNOならば
        ElseIf dr = System.Windows.Forms.DialogResult.No Then
            ' The early exit also skips the reset of time, so an animation in progress keeps
            ' going.
            If sw = False Then
                f.Dispose()
                Exit Sub
            End If
            'キャンセル
        ElseIf dr = System.Windows.Forms.DialogResult.Cancel Then
            If sw = False Then
                f.Dispose()
                Exit Sub
            End If
        End If

        f.Dispose()

        If chart Then
            ' The single layout needs a height of 960 px; the double layout adds the cross grid
            ' below y = 950.
            PictureBoxHS.Size = New Size(541, 960)
        Else
            PictureBoxHS.Size = New Size(541, 1440)
        End If

        ' The animation restarts from dat1.
        time = 0

        ' Fixed epoch for the Asc calculation; asc receives a date rebuilt from the days counted
        ' since it.
        Dim dt0 As New System.DateTime(1996, 7, 1, 0, 0, 0)
        Dim totalTerm As Double = (dat1 - dt0).TotalDays

        ' Longitude offset in days, e.g. 135° → 0.375. It is taken off the Asc date and passed to
        ' PlanetInit as add, so bodies and cusps use the same moment.
        Dim dtm As Double = (longitude1 Mod 180) / 360
        totalTerm = totalTerm - dtm

        ' ReDim discards the previous Planet objects, and both rows are filled again below.
        ReDim planets(1, 32) '0:Outer, 1:Inner
        ' Row 0 must be filled before asc and house are called on planets(0, 0).
        PlanetInit(32, 0, dat1, dtm)

        ' dt0 plus totalTerm days equals dat1 minus the longitude offset. house is given m_asc
        ' right after asc, and DrawMount and DispText read the resulting cusps from m_hs.
        planets(0, 0).asc(dt0.AddSeconds(totalTerm * 86400))
        planets(0, 0).house(planets(0, 0).m_asc)

        ' The same steps for the inner chart, from dat2 and longitude2.
        totalTerm = (dat2 - dt0).TotalDays

        dtm = (longitude2 Mod 180) / 360
        totalTerm = totalTerm - dtm

        PlanetInit(32, 1, dat2, dtm)

        planets(1, 0).asc(dt0.AddSeconds(totalTerm * 86400))
        planets(1, 0).house(planets(1, 0).m_asc)

        ' Both aspect tables are recomputed before drawing, because the grids read them.
        aspect()
        aspect2()

        ' chart True selects the single layout.
        DrawMount(chart)

    End Sub

    ''' <summary>
    ''' One animation step: moves the outer chart to dat1 plus time and redraws. Row 1 of planets,
    ''' the inner chart, is left as Make set it.
    ''' </summary>
    Private Sub FrameMove()

        ' dt is negative when rewinding, so time can fall below 0 and take the chart before dat1.
        time += dt

        Dim dt0 As New System.DateTime(1996, 7, 1, 0, 0, 0)
        Dim totalTerm As Double = (dat1 - dt0).TotalDays

        Dim dtm As Double = (longitude1 Mod 180) / 360
        ' time / 86400 turns seconds into days, e.g. ten ticks at speed 1 give 36000 s, which adds
        ' 0.4167 day.
        totalTerm = totalTerm - dtm + time / 86400

        ' PlanetInit counts elapsed days from dat1 + time, the same moment used for the Asc date
        ' above.
        Dim dt2 As New Date(dat1.Year, dat1.Month, dat1.Day, dat1.Hour, dat1.Minute, dat1.Second)
        dt2 = dt2.AddSeconds(time)
        PlanetInit(32, 0, dt2, dtm)

        ' The Asc and cusps move by the same offset as the bodies.
        planets(0, 0).asc(dt0.AddSeconds(totalTerm * 86400))
        planets(0, 0).house(planets(0, 0).m_asc)

        ' aspect2 also reruns, because the outer chart it compares has moved.
        aspect()
        aspect2()

        DrawMount(chart)

    End Sub

End Class
