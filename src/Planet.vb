' Computes ecliptic longitudes of solar-system bodies, plus an ascending point and twelve cusp
' angles. Init drives the orbit path: kepler solves the orbit in its own plane, and ecliptic
' rotates that point into heliocentric ecliptic coordinates in x0. The constructor taking an earth
' Planet recomputes that shared earth object before each of its own Init calls, so both x0 vectors
' refer to the same day. It then takes the difference to get the geocentric longitude, distance, a
' light-time correction and a retrograde flag from a one-day comparison. Other constructors take
' the longitude from the lunar series in InitMoon, from fixed linear rates chosen by a switch, or
' directly from the caller; asc and house fill m_asc and m_hs independently of the orbit state.
Option Strict On

Public Class Planet

#Region "Constant"
    ''' <summary>
    ''' Observer body whose x0 is subtracted from this body's x0; the element-only constructor
    ''' points it at the instance itself, and other constructors call recompute on it, so its x0,
    ''' ex, m_el and m_d change as a side effect.
    ''' </summary>
    Public m_earth As Planet

    ''' <summary>
    ''' A value of 1 makes kepler return at once without solving the orbit; m_nday is a day count
    ''' from m_dat0 and may be fractional or negative.
    ''' </summary>
    Public m_pno As Integer
    Public m_dat0 As Date
    Public m_nday As Double

    ''' <summary>
    ''' Of the orbital elements, kepler reads m_a, m_e, m_l0 and m_nperday, and ecliptic reads m_s,
    ''' m_i and m_w, all angles in degrees.
    ''' </summary>
    Public m_a As Double
    Public m_e As Double
    Public m_l0 As Double
    Public m_nperday As Double
    Public m_ra As Double
    Public m_rb As Double
    Public m_t As Double
    Public m_s As Double
    Public m_i As Double
    Public m_w As Double

    ''' <summary>
    ''' Instance fields rather than constants; CNST_DR turns degrees into radians, and CNST_TAU is
    ''' the light time in seconds for one AU used in the delay step.
    ''' </summary>
    Public CNST_G As Double = 0.00000000006673              '万有引力定数G(m/kg*s^2)
    Public CNST_C As Double = 299792458                     '光速c(m/s)
    Public CNST_AU As Double = 149597870700                 'AU(m)
    Public CNST_DR As Double = 0.017453292519943            'degree->radian
    Public CNST_TAU As Double = 499.004782                  '光の速度で1AU進む時間

    Public m_m As Double
    Public m_r As Double
#End Region


#Region "直交座標系xyz"
    ''' <summary>
    ''' After Init, x0 holds heliocentric ecliptic coordinates in the units of m_a; ex holds the
    ''' geocentric difference in the earth-based constructor, or a longitude in x(0) in the lunar,
    ''' fixed-rate and direct constructors.
    ''' </summary>
    Public x0 As New Vector(3)
    Public ex As New Vector(3)      '惑星のベクトル

    ''' <summary>
    ''' Kept in [0, 360) by the constructors that set it; Init resets it and m_d to 0.
    ''' </summary>
    Public m_el As Double           '黄経
    Public m_d As Double            '距離
    Public m_rev As Boolean         '逆行
#End Region


#Region "天体データ 入力"
    '0 地球     1974.12.31 0:00
    '1 太陽     原点（複素数）
    '2 月       1974.12.31 0:00
    '3 水星     1996.7.1   0:00
    '4 金星     1996.7.1   0:00
    '5 火星     1996.7.1   0:00
    '6 木星     1996.7.1   0:00
    '7 土星     1996.7.1   0:00
    '8 天王星   1996.7.1   0:00
    '9 海王星   1996.7.1   0:00
#End Region

#Region "引数"
    '扱う惑星の場合、
    '引数なし
    '直前のプロパティをそのまま使用する。

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds a body from its orbital elements and computes its heliocentric position for nday;
    ''' with no observer given, the body acts as its own earth.
    ''' </summary>
    Public Sub New(ByVal pno As Integer, _
               ByVal nday As Double, _
               ByVal dat0 As Date, _
               ByVal aa As Double, _
               ByVal ae As Double, _
               ByVal al0 As Double, _
               ByVal anperday As Double, _
               ByVal ara As Double, _
               ByVal arb As Double, _
               ByVal at As Double, _
               ByVal aas As Double, _
               ByVal ai As Double, _
               ByVal aw As Double, _
               ByVal am As Double, _
               ByVal ar As Double)

#Region "基本データ作成"
        m_pno = pno                 '惑星番号
        m_dat0 = dat0               '基準日
        m_nday = nday               '経過日数(日)
#End Region

#Region "軌道要素"
        m_a = aa                    '長半径(AU)
        m_e = ae                    '離心率
        m_l0 = al0                  '初期平均黄経(゜)
        m_nperday = anperday        '公転速度(゜/day)
        m_ra = ara                  'Earth to Jupiter まで
        m_rb = arb                  'Uranus  to Netune まで

        m_t = at                    '近日点通過時刻(基準日より日数)
        m_s = aas                   '昇交点黄経(゜)
        m_i = ai                    '軌道傾斜角(゜)
        m_w = aw                    '近日点引数(゜)
#End Region

#Region "大きさ"
        m_m = am                    '質量(kg)
        m_r = ar                    '半径(m)
#End Region

        ' Self-reference lets this object be passed later as the earth argument of the geocentric
        ' constructor, which calls recompute on it.
        m_earth = Me
        m_rev = False
        x0 = New Vector(3)
        ex = New Vector(3)

#Region "逆行"
        ' 軌道計算
        Init(nday)

#End Region

    End Sub

    ''' <summary>
    ''' Geocentric constructor: it computes longitude one day earlier, then now, then again with
    ''' light-time delay, and sets m_rev by comparing the first and last longitudes.
    ''' </summary>
    Public Sub New(ByVal pno As Integer, _
               ByVal nday As Double, _
               ByVal dat0 As Date, _
               ByVal aa As Double, _
               ByVal ae As Double, _
               ByVal al0 As Double, _
               ByVal anperday As Double, _
               ByVal ara As Double, _
               ByVal arb As Double, _
               ByVal at As Double, _
               ByVal aas As Double, _
               ByVal ai As Double, _
               ByVal aw As Double, _
               ByVal am As Double, _
               ByVal ar As Double, _
               ByVal earth As Planet)

#Region "基本データ作成"
        m_pno = pno                 '惑星番号
        m_dat0 = dat0               '基準日
        m_nday = nday               '経過日数(日)
#End Region

#Region "軌道要素"
        m_a = aa                    '長半径(AU)
        m_e = ae                    '離心率
        m_l0 = al0                  '初期平均黄経(゜)
        m_nperday = anperday        '公転速度(゜/day)
        m_ra = ara                  'Earth to Jupiter まで
        m_rb = arb                  'Uranus  to Netune まで

        m_t = at                    '近日点通過時刻(基準日より日数)
        m_s = aas                   '昇交点黄経(゜)
        m_i = ai                    '軌道傾斜角(゜)
        m_w = aw                    '近日点引数(゜)
#End Region

#Region "大きさ"
        m_m = am                    '質量(kg)
        m_r = ar                    '半径(m)
#End Region

        m_earth = earth
        m_rev = False

        x0 = New Vector(3)
        ex = New Vector(3)


        '地球の位置を計算
        m_earth.recompute(nday - 1)

        ' 軌道計算
        Init(nday - 1)

        ' Geocentric vector is the body position minus the earth position, both from
        ' Init/recompute at nday - 1 so the times match.
        ex = New Vector(3)
        ex.x(0) = x0.x(0) - m_earth.x0.x(0)
        ex.x(1) = x0.x(1) - m_earth.x0.x(1)
        ex.x(2) = x0.x(2) - m_earth.x0.x(2)

        ' Atan only covers -90..90 degrees, so a negative x adds pi to reach the other half-plane;
        ' e.g. ex = (-1, 1): Atan(-1) = -pi/4, plus pi gives 3pi/4, which is 135 degrees.
        m_el = Math.Atan(ex.x(1) / ex.x(0))
        If ex.x(0) < 0 Then m_el = m_el + Math.PI        '第2・第3象限の場合
        ' VB Mod on Double keeps the sign of the dividend, so a negative result stays negative and
        ' the next line adds 360 to bring it into [0, 360).
        m_el = m_el / CNST_DR Mod 360
        If m_el < 0 Then m_el = m_el + 360

        ' Longitude one day before nday, kept for the retrograde comparison at the end.
        Dim elev0 As Double = m_el

        x0 = New Vector(3)
        ex = New Vector(3)

        '地球の位置を計算
        m_earth.recompute(nday)

        ' 軌道計算
        Init(nday)

        ex.x(0) = x0.x(0) - m_earth.x0.x(0)
        ex.x(1) = x0.x(1) - m_earth.x0.x(1)
        ex.x(2) = x0.x(2) - m_earth.x0.x(2)

        m_el = Math.Atan(ex.x(1) / ex.x(0))
        If ex.x(0) < 0 Then m_el = m_el + Math.PI        '第2・第3象限の場合
        m_el = m_el / CNST_DR Mod 360
        If m_el < 0 Then m_el = m_el + 360

        ' Distance from earth in the units of m_a, taken before the delay step because the delay
        ' depends on it.
        m_d = ex.Abs()

        ' 遅延
        Dim dt As Double = (m_d * CNST_TAU) / 86400
        ' Light-time delay: the body is placed at nday - dt while the earth stays at nday; e.g.
        ' m_d = 1 gives dt = 499.004782 / 86400, about 0.005776 days (8.3 minutes).
        Init(nday - dt)

        ex = New Vector(3)
        ex.x(0) = x0.x(0) - m_earth.x0.x(0)
        ex.x(1) = x0.x(1) - m_earth.x0.x(1)
        ex.x(2) = x0.x(2) - m_earth.x0.x(2)

        m_el = Math.Atan(ex.x(1) / ex.x(0))
        If ex.x(0) < 0 Then m_el = m_el + Math.PI        '第2・第3象限の場合
        m_el = m_el / CNST_DR Mod 360
        If m_el < 0 Then m_el = m_el + 360

        m_d = ex.Abs()

        ' デバッグ用
        ex.x(0) = ex.x(0) / CNST_DR
        ex.x(1) = ex.x(1) / CNST_DR
        ex.x(2) = ex.x(2) / CNST_DR

        ' The first clause marks the body retrograde when its longitude one day earlier (elev0) is
        ' larger than now, e.g. 120.4 then 120.1. A difference of 180 or more is a forward step
        ' across 0°, such as 358.5 to 0.3, and does not count. The second clause marks a backward
        ' step across 0°, such as 0.3 then 359.8.
        If (0 < elev0 - m_el And elev0 - m_el < 180) Or _
           (elev0 - m_el < -180) Then
            ' m_rev is only ever set to True here; it stays False from the earlier assignment
            ' otherwise.
            m_rev = True
        End If

    End Sub

    'add=1の場合、地球から見て少し先の座標をとる
    Public Sub New(ByVal pno As Integer, _
               ByVal nday As Double, _
               ByVal dat0 As Date, _
               ByVal add As Double, _
               ByVal earth As Planet, ByVal moon As Boolean)

#Region "基本データ作成"
        m_pno = pno                 '惑星番号
        m_dat0 = dat0               '基準日
        ' The offset add is folded into m_nday, so every moment below is shifted by it.
        m_nday = nday + add         '経過日数(日)
#End Region

#Region "軌道要素"
        m_a = 0                     '長半径(AU)
        m_e = 0                     '離心率
        m_l0 = 0                    '初期平均黄経(゜)
        m_nperday = 0               '公転速度(゜/day)
        m_ra = 0                    'Earth to Jupiter まで
        m_rb = 0                    'Uranus  to Netune まで

        m_t = 0                     '近日点通過時刻(基準日より日数)
        m_s = 0                     '昇交点黄経(゜)
        m_i = 0                     '軌道傾斜角(゜)
        m_w = 0                     '近日点引数(゜)
#End Region

#Region "大きさ"
        m_m = 0                     '質量(kg)
        m_r = 0                     '半径(m)
#End Region

        m_earth = earth
        m_el = 0
        m_d = 0
        m_rev = False
        x0 = New Vector(3)

        '------------------------------------
        '30分前と現在で逆行の判定を行う
        '------------------------------------

        Dim ref As New Date(1974, 12, 31, 0, 0, 0)
        ' dd rounds up and dr = m_nday - dd lies in (-1, 0], so hh, mm and ss below are zero or
        ' negative; e.g. m_nday = 10.25 gives dd = 11, dr = -0.75, hh = -18, mm = 0, ss = 0.
        Dim dd As Double = Math.Ceiling(m_nday)
        Dim dr As Double = m_nday - dd                  '零点
        Dim hh As Double = Math.Truncate(dr * 24)
        Dim mm As Double = Math.Truncate(dr * 24 * 60) Mod 60
        Dim ss As Double = Math.Truncate(dr * 24 * 60 * 60) Mod 60
        ' TimeSpan sums its components, so negative hours pull the day count back; with the
        ' example above TimeSpan(11, -18, 0, 0) is 10 days 6 hours, the same as 10.25 days.
        Dim ts1 As New System.TimeSpan(CInt(dd), CInt(hh), CInt(mm), CInt(ss))
        Dim moment As Date = dat0 + ts1

        Dim tt As TimeSpan = moment - ref
        ' Days elapsed since the fixed reference of 1974-12-31, not an absolute day number.
        Dim djd As Double = tt.TotalDays                'ユリウス通日
        Dim t0 As Double = djd / 365.25                 'ユリウス年
        ' t0 counts 365.25-day years from the reference, which matches the lunar series whose mean
        ' term moves 4812.67881 degrees per unit of t; the second term adds a small time-dependent
        ' correction.
        Dim t1 As Double = t0 + (0.0317 * t0 + 1.43) * 0.000001     'ユリウス千年紀(がつく)

        hh = Math.Truncate(dr * 24)
        mm = Math.Truncate(dr * 24 * 60) Mod 60
        ss = Math.Truncate(dr * 24 * 60 * 60) Mod 60
        ts1 = New System.TimeSpan(CInt(dd), CInt(hh), CInt(mm), CInt(ss))
        moment = dat0 + ts1

        tt = moment - ref
        djd = tt.TotalDays                'ユリウス通日
        t0 = djd / 365.25                 'ユリウス年
        t1 = t0 + (0.0317 * t0 + 1.43) * 0.000001     'ユリウス千年紀(がつく)

        ' Every branch moves the moment 30 minutes earlier. Adding 30 minutes and taking one hour
        ' off nets -30 minutes, and when hh is 0, setting it to 23 and taking a day off nets -24h
        ' + 23h + 30min. For example, hh = -18, mm = 0 becomes hh = -19, mm = 30, which is 18.5
        ' hours back.
        If 30 < mm Then
            mm = mm - 30
        Else
            mm = mm + 30
            If hh <> 0 Then
                hh = hh - 1
            Else
                hh = 23
                dd = dd - 1
            End If
        End If

        ts1 = New System.TimeSpan(CInt(dd), CInt(hh), CInt(mm), CInt(ss))
        moment = dat0 + ts1

        tt = moment - ref
        djd = tt.TotalDays                'ユリウス通日
        t0 = djd / 365.25                 'ユリウス年
        t1 = t0 + (0.0317 * t0 + 1.43) * 0.000001     'ユリウス千年紀(がつく)

        ' 軌道計算
        InitMoon(t1)

        ' InitMoon leaves the longitude unreduced in ex.x(0), so it is wrapped into [0, 360) here;
        ' this is the value 30 minutes before the moment.
        m_el = ex.x(0) Mod 360
        If m_el < 0 Then m_el = m_el + 360
        Dim elev0 As Double = m_el

        ' Rebuilds the current moment from the unchanged dd and dr, so this second InitMoon call
        ' gives the longitude at the moment itself.
        dd = Math.Ceiling(m_nday)
        hh = Math.Truncate(dr * 24)
        mm = Math.Truncate(dr * 24 * 60) Mod 60
        ss = Math.Truncate(dr * 24 * 60 * 60) Mod 60
        ts1 = New System.TimeSpan(CInt(dd), CInt(hh), CInt(mm), CInt(ss))
        moment = dat0 + ts1

        tt = moment - ref
        djd = tt.TotalDays                'ユリウス通日
        t0 = djd / 365.25                 'ユリウス年
        t1 = t0 + (0.0317 * t0 + 1.43) * 0.000001     'ユリウス千年紀(がつく)

        ' 軌道計算
        InitMoon(t1)

        m_el = ex.x(0) Mod 360
        If m_el < 0 Then m_el = m_el + 360

        '### 下記の判定が逆転するものを逆行とする
        '３６０度の回転をしている箇所を緩和する条件式に変更
        If (0 < elev0 - m_el And elev0 - m_el < 180) Or _
           (elev0 - m_el < -180) Then
            ' Uses the same wrap-aware test as the geocentric constructor, here over a 30-minute
            ' step instead of one day.
            m_rev = True
        End If

    End Sub

    ' ダミーコンストラクタ
    '黄経を直接指定して作成する。
    Public Sub New(ByVal pno As Integer, _
              ByVal nday As Double, _
              ByVal dat0 As Date, _
              ByVal ax As Double, _
              ByVal earth As Planet)

#Region "基本データ作成"
        m_pno = pno                 '惑星番号
        m_dat0 = dat0               '基準日
        m_nday = nday               '経過日数(日)
#End Region

#Region "軌道要素"
        m_a = 0                     '長半径(AU)
        m_e = 0                     '離心率
        m_l0 = 0                    '初期平均黄経(゜)
        m_nperday = 0               '公転速度(゜/day)
        m_ra = 0                    'Earth to Jupiter まで
        m_rb = 0                    'Uranus  to Netune まで

        m_t = 0                     '近日点通過時刻(基準日より日数)
        m_s = 0                     '昇交点黄経(゜)
        m_i = 0                     '軌道傾斜角(゜)
        m_w = 0                     '近日点引数(゜)
#End Region

#Region "大きさ"
        m_m = 0                     '質量(kg)
        m_r = 0                     '半径(m)
#End Region

        m_earth = earth
        ' Longitude is taken directly from ax, without range reduction, and mirrored into ex.x(0)
        ' so callers can read it from either place.
        m_el = ax
        m_d = 0
        m_rev = False

        x0 = New Vector(3)
        ex = New Vector(3)

        ex.x(0) = ax
        ex.x(1) = 0
        ex.x(2) = 0

    End Sub

    ' 公転速度だけ指定する
    '土星 1
    Public Sub New(ByVal pno As Integer, _
               ByVal nday As Double, _
               ByVal dat0 As Date, _
               ByVal sw As Integer, _
               ByVal earth As Planet)

#Region "基本データ作成"
        m_pno = pno                 '惑星番号
        m_dat0 = dat0               '基準日
        m_nday = nday               '経過日数(日)
#End Region

#Region "軌道要素"
        m_a = 0                     '長半径(AU)
        m_e = 0                     '離心率
        m_l0 = 0                    '初期平均黄経(゜)
        m_nperday = 0               '公転速度(゜/day)
        m_ra = 0                    'Earth to Jupiter まで
        m_rb = 0                    'Uranus  to Netune まで

        m_t = 0                     '近日点通過時刻(基準日より日数)
        m_s = 0                     '昇交点黄経(゜)
        m_i = 0                     '軌道傾斜角(゜)
        m_w = 0                     '近日点引数(゜)

#End Region

#Region "大きさ"
        m_m = 0                     '質量(kg)
        m_r = 0                     '半径(m)
#End Region

        'm_pno = 3:  1992年 4.1    m_ra = 114.28  以降、1996年 7.1    m_rb = 124.86
        'm_pno = 4:  1992年 10.4   m_ra = 315.94    ／   1996年 7.1    m_rb = 163.06
        'm_pno = 5:  1992年 8.9    m_ra = 340.48  以降  1996年 7.1    m_rb = 240.79
        'm_pno = 6:  1996年 5.1    m_ra =          以降  1996年 7.1    m_rb = 120.53
        'm_pno = 7:  1996年 2.5    m_ra =          以降  1996年 7.1    m_rb = 192.48
        'm_pno = 8:  1996年 8.9    m_ra =          以降  1996年 7.1    m_rb = 196.42
        'm_pno = 9:  1996年 7.1    m_ra =          以降  1996年 7.1    m_rb = 322.66
        '太陽       1996年 7.1    m_ra =          以降  1996年 7.1    m_rb = 235.89

        m_earth = earth
        ' Longitude comes from a fixed linear rate chosen by sw; only sw 0, 1 and 2 set a nonzero
        ' rate, and any other sw leaves m_el and ex at 0.
        m_el = 0
        m_d = 0
        m_rev = False

        x0 = New Vector(3)
        ex = New Vector(3)

        ' sw = 0: longitude = 120.53 + rate * nday, wrapped into [0, 360); e.g. nday = 100 gives
        ' 120.53 + 11.20 = 131.73.
        If sw = 0 Then  '木星
            m_nperday = 0.11201902173913035
            m_el = (120.53 + m_nperday * nday) Mod 360 '黄経
            If m_el < 0 Then m_el = m_el + 360          '第2・第3象限の場合
            ex.x(0) = m_el
        ElseIf sw = 1 Then
            ' sw = 1 has a negative rate and is flagged retrograde unconditionally; e.g. nday =
            ' 100 gives 192.48 - 5.35 = 187.13.
            m_nperday = -0.05347826086956508
            m_el = (192.48 + m_nperday * nday) Mod 360 '黄経
            If m_el < 0 Then m_el = m_el + 360          '第2・第3象限の場合
            ex.x(0) = m_el
            m_rev = True
        ElseIf sw = 2 Then
            m_nperday = -0.05347826086956508
            ' sw = 2 is the sw = 1 longitude turned by 180 degrees; e.g. nday = 100 gives 367.13
            ' Mod 360 = 7.13, also flagged retrograde.
            m_el = (192.48 + m_nperday * nday + 180) Mod 360 '黄経
            If m_el < 0 Then m_el = m_el + 360          '第2・第3象限の場合
            ex.x(0) = m_el
            m_rev = True
        ElseIf sw = 3 Then
            ' sw 3 and 4 give a longitude of 0, so the wrap check cannot change anything.
            m_el = 0
            If m_el < 0 Then m_el = m_el + 360          '第2・第3象限の場合
            ex.x(0) = m_el

        ElseIf sw = 4 Then
            m_el = 0
            If m_el < 0 Then m_el = m_el + 360          '第2・第3象限の場合
            ex.x(0) = m_el
        End If

    End Sub

#End Region


#Region "position"
    '-----------------------------
    'データ編集(再定義)
    '  pno:惑星番号  'dat:経過日数(日)
    '-----------------------------
    Public Sub recompute(ByVal nday As Double)

        ' Moves the body to a new day count and recomputes x0 with no light-time delay; the
        ' geocentric constructor calls this on the shared earth object before each of its own Init
        ' calls.
        m_nday = nday   '経過日数(日)
        x0 = New Vector(3)
        ex = New Vector(3)

#Region "遅延無し"
        ' 軌道計算
        Init(nday)

#End Region

    End Sub

    '----------------------------
    '月の計算
    '----------------------------
    Public Sub InitMoon(ByVal t As Double)

        ' t = ユリウス千年紀

        ex = New Vector(3)

        ' ew is a small correction, in degrees, added to the argument of the largest longitude
        ' term. Each term's argument is in degrees and is converted with CNST_DR just before Sin.
        ' The total longitude in ex.x(0) is not reduced mod 360; the lunar constructor does that.
        Dim ew As Double = 0.004 * Math.Sin((93.8 - 1.33 * t) * CNST_DR) + _
                            0.002 * Math.Sin((248.6 - 19.34 * t) * CNST_DR) + _
                            0.0006 * Math.Sin((66 + 0.2 * t) * CNST_DR) + _
                            0.0006 * Math.Sin((249 - 19.3 * t) * CNST_DR)

        ' 月の黄経
        ex.x(0) = 124.8754 + _
                  4812.67881 * t + _
                  6.2887 * Math.Sin((338.915 + 4771.9886 * t + ew) * CNST_DR) + _
                  1.274 * Math.Sin((107.248 - 4133.3526 * t) * CNST_DR) + _
                  0.6583 * Math.Sin((51.668 + 8905.3422 * t) * CNST_DR) + _
                  0.2136 * Math.Sin((317.831 + 9543.9773 * t) * CNST_DR) + _
                  0.1856 * Math.Sin((176.531 + 359.9905 * t) * CNST_DR) + _
                  0.1143 * Math.Sin((292.463 + 9664.0404 * t) * CNST_DR) + _
                  0.0588 * Math.Sin((86.16 + 638.635 * t) * CNST_DR) + _
                  0.0572 * Math.Sin((103.78 - 3773.363 * t) * CNST_DR) + _
                  0.0533 * Math.Sin((30.58 + 13677.331 * t) * CNST_DR) + _
                  0.0459 * Math.Sin((124.86 - 8545.352 * t) * CNST_DR) + _
                  0.041 * Math.Sin((342.38 + 4411.998 * t) * CNST_DR) + _
                  0.0348 * Math.Sin((25.83 + 4452.671 * t) * CNST_DR) + _
                  0.0305 * Math.Sin((155.45 + 5131.979 * t) * CNST_DR) + _
                  0.0153 * Math.Sin((240.79 + 758.698 * t) * CNST_DR) + _
                  0.0125 * Math.Sin((271.38 + 14436.029 * t) * CNST_DR) + _
                  0.011 * Math.Sin((226.45 - 4892.052 * t) * CNST_DR) + _
                  0.0107 * Math.Sin((55.58 - 13038.696 * t) * CNST_DR) + _
                  0.01 * Math.Sin((296.75 + 14315.966 * t) * CNST_DR) + _
                  0.0085 * Math.Sin((34.5 - 8266.71 * t) * CNST_DR) + _
                  0.0079 * Math.Sin((290.7 - 4493.34 * t) * CNST_DR) + _
                  0.0068 * Math.Sin((228.2 + 9265.33 * t) * CNST_DR) + _
                  0.0052 * Math.Sin((133.1 + 319.32 * t) * CNST_DR) + _
                  0.005 * Math.Sin((202.4 + 4812.66 * t) * CNST_DR) + _
                  0.0048 * Math.Sin((68.6 - 19.34 * t) * CNST_DR) + _
                  0.004 * Math.Sin((34.1 + 13317.34 * t) * CNST_DR) + _
                  0.004 * Math.Sin((9.5 + 18449.32 * t) * CNST_DR) + _
                  0.004 * Math.Sin((93.8 - 1.33 * t) * CNST_DR) + _
                  0.0039 * Math.Sin((103.3 + 17810.68 * t) * CNST_DR) + _
                  0.0037 * Math.Sin((65.1 + 5410.62 * t) * CNST_DR) + _
                  0.0027 * Math.Sin((321.3 + 9183.99 * t) * CNST_DR) + _
                  0.0026 * Math.Sin((174.8 - 13797.39 * t) * CNST_DR) + _
                  0.0024 * Math.Sin((82.7 + 998.63 * t) * CNST_DR) + _
                  0.0024 * Math.Sin((4.7 + 9224.66 * t) * CNST_DR) + _
                  0.0022 * Math.Sin((121.4 - 8185.36 * t) * CNST_DR) + _
                  0.0021 * Math.Sin((134.4 + 9903.97 * t) * CNST_DR) + _
                  0.0021 * Math.Sin((173.1 + 719.98 * t) * CNST_DR) + _
                  0.0021 * Math.Sin((100.3 - 3413.37 * t) * CNST_DR) + _
                  0.002 * Math.Sin((248.6 - 19.34 * t) * CNST_DR) + _
                  0.0018 * Math.Sin((98.1 + 4013.29 * t) * CNST_DR) + _
                  0.0016 * Math.Sin((344.1 + 18569.38 * t) * CNST_DR) + _
                  0.0012 * Math.Sin((52.1 - 12678.71 * t) * CNST_DR) + _
                  0.0011 * Math.Sin((250.3 + 19208.02 * t) * CNST_DR) + _
                  0.0009 * Math.Sin((81 - 8586 * t) * CNST_DR) + _
                  0.0008 * Math.Sin((207 + 14037.3 * t) * CNST_DR) + _
                  0.0008 * Math.Sin((31 - 7906.7 * t) * CNST_DR) + _
                  0.0007 * Math.Sin((346 + 4052 * t) * CNST_DR) + _
                  0.0007 * Math.Sin((294 - 4853.3 * t) * CNST_DR) + _
                  0.0007 * Math.Sin((90 + 278.6 * t) * CNST_DR) + _
                  0.0006 * Math.Sin((237 + 1118.7 * t) * CNST_DR) + _
                  0.0005 * Math.Sin((82 + 22582.7 * t) * CNST_DR) + _
                  0.0005 * Math.Sin((276 + 19088 * t) * CNST_DR) + _
                  0.0005 * Math.Sin((73 - 17450.7 * t) * CNST_DR) + _
                  0.0005 * Math.Sin((112 + 5091.3 * t) * CNST_DR) + _
                  0.0004 * Math.Sin((116 - 398.7 * t) * CNST_DR) + _
                  0.0004 * Math.Sin((25 - 120.1 * t) * CNST_DR) + _
                  0.0004 * Math.Sin((181 + 9584.7 * t) * CNST_DR) + _
                  0.0004 * Math.Sin((18 + 720 * t) * CNST_DR) + _
                  0.0003 * Math.Sin((60 - 3814 * t) * CNST_DR) + _
                  0.0003 * Math.Sin((13 - 3494.7 * t) * CNST_DR) + _
                  0.0003 * Math.Sin((13 + 18089.3 * t) * CNST_DR) + _
                  0.0003 * Math.Sin((152 + 5492 * t) * CNST_DR) + _
                  0.0003 * Math.Sin((317 - 40.7 * t) * CNST_DR) + _
                  0.0003 * Math.Sin((348 + 23221.3 * t) * CNST_DR)

        ' eb is added inside the argument of the main latitude term in the same way; the latitude
        ' sum goes to ex.x(1) in degrees, and ex.x(2) is set to 0.
        Dim eb As Double = 0.0267 * Math.Sin((68.64 - 19.341 * t) * CNST_DR) + _
                           0.0043 * Math.Sin((342 - 19.36 * t) * CNST_DR) + _
                           0.004 * Math.Sin((93.8 - 1.33 * t) * CNST_DR) + _
                           0.002 * Math.Sin((248.6 - 19.34 * t) * CNST_DR) + _
                           0.0005 * Math.Sin((358 - 19.4 * t) * CNST_DR)
        ' 月の黄緯
        ex.x(1) = (5.1282 * Math.Sin((236.231 + 4832.0202 * t + eb) * CNST_DR) + _
                   0.2806 * Math.Sin((215.147 + 9604.0088 * t) * CNST_DR) + _
                   0.2777 * Math.Sin((77.316 + 60.0316 * t) * CNST_DR) + _
                   0.1732 * Math.Sin((4.563 - 4073.322 * t) * CNST_DR) + _
                   0.0554 * Math.Sin((308.98 + 8965.374 * t) * CNST_DR) + _
                   0.0463 * Math.Sin((343.48 + 698.667 * t) * CNST_DR) + _
                   0.0326 * Math.Sin((287.9 + 13737.362 * t) * CNST_DR) + _
                   0.0172 * Math.Sin((194.06 + 14375.997 * t) * CNST_DR) + _
                   0.0093 * Math.Sin((25.6 - 8845.31 * t) * CNST_DR) + _
                   0.0088 * Math.Sin((98.4 - 4711.96 * t) * CNST_DR) + _
                   0.0082 * Math.Sin((1.1 - 3713.33 * t) * CNST_DR) + _
                   0.0043 * Math.Sin((322.4 + 5470.66 * t) * CNST_DR) + _
                   0.0042 * Math.Sin((266.8 + 18509.35 * t) * CNST_DR) + _
                   0.0034 * Math.Sin((188 - 4433.31 * t) * CNST_DR) + _
                   0.0025 * Math.Sin((312.5 + 8605.38 * t) * CNST_DR) + _
                   0.0022 * Math.Sin((291.4 + 13377.37 * t) * CNST_DR) + _
                   0.0021 * Math.Sin((340 + 1058.66 * t) * CNST_DR) + _
                   0.0019 * Math.Sin((218.6 + 9244.02 * t) * CNST_DR) + _
                   0.0018 * Math.Sin((291.8 - 8206.68 * t) * CNST_DR) + _
                   0.0018 * Math.Sin((52.8 + 5192.01 * t) * CNST_DR) + _
                   0.0017 * Math.Sin((168.7 + 14496.06 * t) * CNST_DR) + _
                   0.0016 * Math.Sin((73.8 + 420.02 * t) * CNST_DR) + _
                   0.0015 * Math.Sin((262.1 + 9284.69 * t) * CNST_DR) + _
                   0.0015 * Math.Sin((31.7 + 9964 * t) * CNST_DR) + _
                   0.0014 * Math.Sin((260.8 - 299.96 * t) * CNST_DR) + _
                   0.0013 * Math.Sin((239.7 + 4472.03 * t) * CNST_DR) + _
                   0.0013 * Math.Sin((30.4 + 379.35 * t) * CNST_DR) + _
                   0.0012 * Math.Sin((304.9 + 4812.68 * t) * CNST_DR) + _
                   0.0012 * Math.Sin((12.4 - 4851.36 * t) * CNST_DR) + _
                   0.0011 * Math.Sin((173 + 19147.99 * t) * CNST_DR) + _
                   0.001 * Math.Sin((312.9 - 12978.66 * t) * CNST_DR) + _
                   0.0008 * Math.Sin((1 + 17870.7 * t) * CNST_DR) + _
                   0.0008 * Math.Sin((190 + 9724.1 * t) * CNST_DR) + _
                   0.0007 * Math.Sin((22 + 13098.7 * t) * CNST_DR) + _
                   0.0006 * Math.Sin((117 + 5590.7 * t) * CNST_DR) + _
                   0.0006 * Math.Sin((47 - 13617.3 * t) * CNST_DR) + _
                   0.0005 * Math.Sin((22 - 8485.3 * t) * CNST_DR) + _
                   0.0005 * Math.Sin((150 + 4193.4 * t) * CNST_DR) + _
                   0.0004 * Math.Sin((119 - 9483.9 * t) * CNST_DR) + _
                   0.0004 * Math.Sin((246 + 23281.3 * t) * CNST_DR) + _
                   0.0004 * Math.Sin((301 + 10242.6 * t) * CNST_DR) + _
                   0.0004 * Math.Sin((126 + 9325.4 * t) * CNST_DR) + _
                   0.0004 * Math.Sin((104 + 14097.4 * t) * CNST_DR) + _
                   0.0003 * Math.Sin((340 + 22642.7 * t) * CNST_DR) + _
                   0.0003 * Math.Sin((270 + 18149.4 * t) * CNST_DR) + _
                   0.0003 * Math.Sin((358 - 3353.3 * t) * CNST_DR) + _
                   0.0003 * Math.Sin((148 + 19268 * t) * CNST_DR))

        ' 月の動径
        ex.x(2) = 0

    End Sub

    '-----------------------------
    '軌道座標(x0)・黄道座標(ex)計算
    '  pno:惑星番号  'dat:経過日数(日)
    '-----------------------------
    '軌道座標
    Public Sub Init(ByVal nday As Double)

        ' Two-step pipeline: kepler gives the point in the orbit plane with the focus at the
        ' origin, and ecliptic rotates it by the node, inclination and perihelion angles into
        ' ecliptic axes.
        Dim xx0 As New Vector(3)
        'ケプラー方程式を解く
        kepler(nday, xx0)

        'ベクトルに代入
        x0 = New Vector(3)
        x0.x(0) = xx0.x(0)
        x0.x(1) = xx0.x(1)
        x0.x(2) = xx0.x(2)

        '黄道座標
        Dim xyz As New Vector(3)
        ' z is passed along, but the rotation reads only x and y, which fits kepler always
        ' producing z = 0.
        ecliptic(x0.x(0), x0.x(1), x0.x(2), xyz)
        '軌道終了時、解なしならば原点にする
        If Double.IsNaN(xyz.x(0)) Or _
           Double.IsNaN(xyz.x(1)) Or _
           Double.IsNaN(xyz.x(2)) Then
            ' If any rotated coordinate is NaN, the body is placed at the origin instead of
            ' carrying NaN into later differences and Atan calls.
            x0.x(0) = 0
            x0.x(1) = 0
            x0.x(2) = 0
        Else
            x0.x(0) = xyz.x(0)
            x0.x(1) = xyz.x(1)
            x0.x(2) = xyz.x(2)
        End If

        ' Clears the geocentric results, so anything reading m_el or m_d after recompute sees 0
        ' until a constructor sets them again.
        ex = New Vector(3)
        m_el = 0
        m_d = 0

    End Sub

#End Region


#Region "ケプラー方程式"
    '惑星番号とn日目を与え真近点離角をラジアンで返す  'memo:v:真近点離角
    Public Function kepler(ByVal nday As Double, ByRef xx As Vector) As Double

        ' xx is passed ByRef and replaced, so early returns hand back whatever ZeroVec produced.
        xx = xx.ZeroVec()
        If m_pno = 1 Then
            Return 0.0
        End If

        '計算開始日より前になったとき
        If nday < 0 Then
            ' 360000 degrees is exactly 1000 turns, so the mean anomaly's sines are unchanged. The
            ' addition is written to the field m_l0 itself, so each call with a negative nday adds
            ' another 360000.
            Dim dl As Double = 360000   '今後，大きくずれることは無いのでこの程度とした．
            m_l0 = m_l0 + dl
            Dim nlead As Double = (m_nperday * nday + m_l0)
            ' Even after the offset a negative mean longitude ends the solve with a message box
            ' and a return value of 0.
            If nlead < 0.0 Then
                MessageBox.Show("too past day!", "error")
                Return 0
            End If
        End If

        ' Mean anomaly in degrees from a linear rate and an initial value, converted to radians
        ' for the trig below.
        Dim mm As Double = m_nperday * nday + m_l0  'mm:任意の時刻T0 おける平均近点離角
        mm = mm * CNST_DR

        '  a:楕円軌道の長半径 e:離心率
        Dim bb As Double, sx As Double, Hsx As Double
        ' Powers of the eccentricity up to the seventh feed the series start value for the
        ' eccentric anomaly.
        Dim e2 As Double = m_e * m_e
        Dim e3 As Double = m_e * m_e * m_e
        Dim e4 As Double = m_e * m_e * m_e * m_e
        Dim e5 As Double = m_e * m_e * m_e * m_e * m_e
        Dim e6 As Double = m_e * m_e * m_e * m_e * m_e * m_e
        Dim e7 As Double = m_e * m_e * m_e * m_e * m_e * m_e * m_e

        ' The series gives a close first estimate of the eccentric anomaly E; for e = 0 every
        ' correction vanishes and E = M.
        bb = mm + (m_e - 0.125 * e3 + 0.005208333333333333 * e5 - 0.00010850694444444444 * e7) * Math.Sin(mm) _
           + (0.5 * e2 - 0.16666666666666666 * e4 + 0.020833333333333332 * e6) * Math.Sin(2 * mm) _
           + (0.375 * e3 - 0.2109375 * e5 + 0.0474609375 * e7) * Math.Sin(3 * mm) _
           + (0.3333333333333333 * e4 - 0.26666666666666666 * e6) * Math.Sin(4 * mm) _
           + (0.3255208333333333 * e5 - 0.3390842013888889 * e7) * Math.Sin(5 * mm) _
           + (0.3375 * e6) * Math.Sin(6 * mm) _
           + (0.36473524305555555 * e7) * Math.Sin(7 * mm)    'bb:離心近点離角の一般解

        ' Newton iteration on Kepler's equation M = E - e sin E: sx is the step (M - E + e sin E)
        ' / (1 - e cos E), repeated until the step is below 1e-7 rad.
        Do
            sx = (mm - bb + m_e * Math.Sin(bb)) / (1 - m_e * Math.Cos(bb))
            bb = bb + sx
            If Math.Abs(sx) < 0.0000001 Then
                Exit Do
            End If
        Loop

        ' True anomaly from tan v = sqrt(1 - e^2) sin E / (cos E - e).
        Hsx = Math.Sqrt(1 - e2) * Math.Sin(bb) / (Math.Cos(bb) - m_e)
        Dim ss As Double = Math.Atan(Hsx)
        ' Atan returns only -90..90 degrees, so a negative denominator adds pi. For e = 0 and M =
        ' 120 degrees, Atan(-1.732) = -60 degrees, and adding 180 gives 120 degrees.
        If Math.Cos(bb) - m_e < 0 Then ss = ss + Math.PI

        ' Orbit radius r = a(1 - e^2) / (1 + e cos v); for e = 0 it is a for any v.
        Dim rr As Double = m_a * (1 - e2) / (1 + m_e * Math.Cos(ss))
        Dim xd As Double = rr * Math.Cos(ss)
        Dim yd As Double = rr * Math.Sin(ss)
        xx = New Vector(3)
        ' Perihelion lies along +x and the Sun at the origin; z is 0 because the point lies in the
        ' orbit plane.
        xx.x(0) = xd           '正焦点に原点をとった時の軌道座標(x,y)
        xx.x(1) = yd
        xx.x(2) = 0

        ' Returns the true anomaly in radians; Init uses only the coordinates written into xx.
        Return ss
    End Function
#End Region

#Region "黄道座標"

    '軌道面上の座標(x,y)から黄道座標へ変換
    'x,y:軌道面上の座標,
    'w:近日点引数,s:昇交点経度,i:軌道傾斜角(rad)
    'memo:ecliptic_coordinatesは紛らわしいので短縮
    'ecliptic:黄道座標

    Public Sub ecliptic( _
      ByVal x As Double, ByVal y As Double, ByVal z As Double, ByRef xyz As Vector)

        ' A vector of any other length is left untouched.
        If xyz.x.Length <> 3 Then Exit Sub

        ' Node longitude, inclination and perihelion argument are stored in degrees and converted
        ' here.
        Dim s As Double = m_s * CNST_DR
        Dim i As Double = m_i * CNST_DR
        Dim w As Double = m_w * CNST_DR

        Dim xc As New Vector(3)   'ecliptic_coordinateの座標(x,y,z)

        ' This is the orbit-plane point rotated by the perihelion argument w, then tilted by
        ' inclination i, then turned by node longitude s.
        xc.x(0) = x * (Math.Cos(s) * Math.Cos(w) - Math.Sin(s) * Math.Cos(i) * Math.Sin(w)) _
                - y * (Math.Cos(s) * Math.Sin(w) + Math.Sin(s) * Math.Cos(i) * Math.Cos(w))
        xc.x(1) = x * (Math.Sin(s) * Math.Cos(w) + Math.Cos(s) * Math.Cos(i) * Math.Sin(w)) _
                - y * (Math.Sin(s) * Math.Sin(w) - Math.Cos(s) * Math.Cos(i) * Math.Cos(w))
        ' The height above the ecliptic depends only on sin i, so it is 0 for every point when the
        ' inclination is 0.
        xc.x(2) = x * Math.Sin(i) * Math.Sin(w) + y * Math.Sin(i) * Math.Cos(w)

        xyz.x(0) = xc.x(0)
        xyz.x(1) = xc.x(1)
        xyz.x(2) = xc.x(2)

    End Sub

#End Region

#Region "fabs"
    'xの絶対値
    Public Function fabs(ByVal x As Double) As Double
        ' Negates only values below zero, so 0 and positive inputs pass through unchanged.
        Dim y As Double = x
        If y < 0 Then y = -y
        Return y
    End Function
#End Region

#Region "上昇点"

    ''' <summary>
    ''' Holds the result of asc in degrees, in [0, 360).
    ''' </summary>
    Public m_asc As Double
    Public Sub asc(ByVal dat1 As Date)

        '上昇点   その日の夜中の12時ごとに１度ずつ進む

        Dim ref As New Date(1996, 7, 1, 0, 0, 0)
        ' Starting value of 150 degrees at the 1996-07-01 reference moment.
        m_asc = 150.0                 '入力

        Dim tt As TimeSpan = dat1 - ref
        ' tt.Days is the whole-day part of the span, truncated toward zero, so the time of day is
        ' handled separately below.
        Dim day0 As Double = tt.Days   '入力 日付のみ
        ' Folds whole days into one 365.25-day cycle; a negative span gives a negative remainder,
        ' which the next step lifts by one cycle.
        Dim day As Double = day0 Mod 365.25
        If day < 0 Then
            day = day + 365.25
        End If

        ' Maps the cycle to 360 degrees, which is about 0.9856 degrees per day.
        Dim dayd As Double = day / 365.25 * 360

        Dim h As Double = tt.Hours
        Dim mn As Double = tt.Minutes
        Dim sc As Double = tt.Seconds
        ' Fraction of a day from the span's hour, minute and second parts; for a negative span
        ' these parts are negative too.
        Dim tdmn As Double = h / 24 + mn / 1440 + sc / 86400

        ' The fraction of a day advances 361 degrees per full day. For example, dat1 = reference +
        ' 10 days 12 hours gives dayd = 9.856 and secd = 180.5, so m_asc = 150 + 9.856 + 180.5 =
        ' 340.36.
        Dim secd As Double = tdmn * 361


        ' Mod keeps the dividend's sign, so the following check adds 360 to a negative result.
        m_asc = (m_asc + dayd + secd) Mod 360  '黄経地点での上昇点

        If m_asc < 0 Then
            m_asc = m_asc + 360
        End If

    End Sub
#End Region

#Region "ホロスコープ"

    ''' <summary>
    ''' Twelve cusp angles in degrees, filled by house from a starting angle.
    ''' </summary>
    Public m_hs() As Double
    Public Sub house(ByVal aasc As Double)

        ' ハウス192
        ' 1     351
        ' 2     16
        ' 3     38
        ' 4     61
        ' 5     94
        ' 6     119
        ' 7     12
        ' 8     113
        ' 9     141
        ' 10    162
        ' 11    197
        ' 12    231

        ' ハウス192
        ReDim m_hs(11)
        ' Cusp 0 is stored as given, without range reduction.
        m_hs(0) = aasc
        ' Each later cusp is the previous one plus a fixed step, wrapped into [0, 360). For aasc =
        ' 340, cusp 1 is 362 Mod 360 = 2, then 27, 58, 94, 129 and 160.
        m_hs(1) = m_hs(0) + 22
        m_hs(1) = m_hs(1) Mod 360
        If m_hs(1) < 0 Then
            m_hs(1) = m_hs(1) + 360
        End If

        ' ハウス1     351
        m_hs(2) = m_hs(1) + 25     'memo:指定される値(16°)
        m_hs(2) = m_hs(2) Mod 360
        If m_hs(2) < 0 Then
            m_hs(2) = m_hs(2) + 360
        End If

        m_hs(3) = m_hs(2) + 31
        m_hs(3) = m_hs(3) Mod 360
        If m_hs(3) < 0 Then
            m_hs(3) = m_hs(3) + 360
        End If

        m_hs(4) = m_hs(3) + 36
        m_hs(4) = m_hs(4) Mod 360
        If m_hs(4) < 0 Then
            m_hs(4) = m_hs(4) + 360
        End If

        m_hs(5) = m_hs(4) + 35
        m_hs(5) = m_hs(5) Mod 360
        If m_hs(5) < 0 Then
            m_hs(5) = m_hs(5) + 360
        End If

        ' The steps 22, 25, 31, 36, 35 and 31 add up to 180, so cusp 6 is opposite cusp 0, and the
        ' second half reuses the same steps, keeping each cusp opposite the one six places before
        ' it.
        m_hs(6) = m_hs(5) + 31
        m_hs(6) = m_hs(6) Mod 360
        If m_hs(6) < 0 Then
            m_hs(6) = m_hs(6) + 360
        End If

        m_hs(7) = m_hs(6) + 22
        m_hs(7) = m_hs(7) Mod 360
        If m_hs(7) < 0 Then
            m_hs(7) = m_hs(7) + 360
        End If

        m_hs(8) = m_hs(7) + 25
        m_hs(8) = m_hs(8) Mod 360
        If m_hs(8) < 0 Then
            m_hs(8) = m_hs(8) + 360
        End If

        m_hs(9) = m_hs(8) + 31
        m_hs(9) = m_hs(9) Mod 360
        If m_hs(9) < 0 Then
            m_hs(9) = m_hs(9) + 360
        End If

        m_hs(10) = m_hs(9) + 36
        m_hs(10) = m_hs(10) Mod 360
        If m_hs(10) < 0 Then
            m_hs(10) = m_hs(10) + 360
        End If

        ' The eleven steps total 329, so the implied gap from cusp 11 back to cusp 0 is 31
        ' degrees.
        m_hs(11) = m_hs(10) + 35
        m_hs(11) = m_hs(11) Mod 360
        If m_hs(11) < 0 Then
            m_hs(11) = m_hs(11) + 360
        End If

    End Sub

#End Region


End Class
