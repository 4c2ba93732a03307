' Holds the state shared across modules: settings read from NicojHLS.ini, the log buffer, the
' reservation list, the channel table and the per-stream slots. The structures carry their own
' ordering and equality, so Array.Sort and Array.IndexOf can work on their arrays directly.
' Reservations sort by end time, comments sort by mtime, and a channel entry matches a number
' against its sid.
Imports System.Net.Sockets
Module 共通変数
    Public version_str As String = "Nico2HLS v1.06b"
    Public reservetxt_path As String
    Public jklpath As String
    Public NicojHLS_ok As Integer = 0
    Public Apri_END As Integer = 0
    Public first_comment_on As Integer
    Public testmode As Integer = 0
    Public icon_status As Integer = 0
    Public icon_blink As Integer = 1
    Public jkl_fullwrite As Integer
    Public margin_seconds As Integer
    Public margin_seconds_end As Integer
    ''' <summary>
    ''' log1write adds each new line in front, so the newest entry is at the top.
    ''' </summary>
    Public logtext1 As String = ""                             '全てのログを連結した文字列 Form1保存時にファイルにまとめて書く
    Public logtext1_temp As String = ""                        '一時的なログファイル投入
    Public timer1count As Integer = 0
    Public timer1now As Integer = 0
    Public reserve_list() As reservestructure                  '録画予約の全リスト
    Public reservetxt_date As Date                             'reserve.txtファイルのタイムスタンプ変数
    Public Structure reservestructure
        Implements IComparable                                 '並び替えに必要
        Public startt As Integer                               '開始時間 unix time 放送時刻+1分から
        Public endt As Integer                                 '終了時間 unix time
        Public jk_channel As String                            'ニコニコ実況のチャンネル。jk4など
        Public jk_num As Integer                               'ニコニコ実況のチャンネルに対応する数値。4など　jk_channelの番号
        Public title As String                                 '番組名　for文字列output
        Public sid As Integer                                  'sid 固有のID	170＝NHK総合１・東京 、被ったりするので要注意 	HTML書込み時に、StationIDと対比すればサービス名を書き込める
        Public uid As String                                   'uid 番組の固有ID	HTML書込み時にipg{uid}.htmlをリンクすればOK
        Public margin As Integer
        ''' <summary>
        ''' Orders by endt only, so Array.Sort on reserve_list puts the reservation that ends first
        ''' at index 0; entries with equal endt keep no set order.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements IComparable.CompareTo                   'objは比較対象
            '並び替えに必要なルーチン
            Return endt.CompareTo(CType(obj, reservestructure).endt) '終了時間
        End Function
    End Structure
    Public Structure sidstructure
        Public jkid As Integer                                 'SIDに合ったTSIDを返す, 未発見ならば0を返す
        Public nid As Integer
        Public sid As Integer    '照合用SID
        Public chiiki As String
        Public jigyousha As String
        ''' <summary>
        ''' The argument is converted to text and then to a number and compared with sid. Because of
        ''' this, the non-generic Array.IndexOf(ch_list, i) in TSID2jk finds the row whose sid
        ''' equals i: for i = 170, the row with sid 170. Nothing or an empty string never matches.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim s = CType(obj, String)                   '比較のため文字列に変換
            If s = "" Then Return False                        '空文字なら常にFalse
            If sid = CType(s, Double) Then                   'sidと合ってたらTrue
                Return True
            Else
                Return False
            End If
        End Function
    End Structure
    Public ch_list() As sidstructure
    Public Structure resustructure
        Implements IComparable
        Public message As String
        Public mtime As Integer
        Public dtime As Date
        Public user_id As String
        Public xml As String
        ''' <summary>
        ''' Array.Sort on these comments puts them in ascending mtime order.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements IComparable.CompareTo                  'objは比較対象
            Return mtime.CompareTo(CType(obj, resustructure).mtime) 'mtime順に並びかえて結果を返す
        End Function
        ''' <summary>
        ''' Only xml is compared, so two comments with identical xml text count as equal even when
        ''' their mtime or user_id differ; Nothing or "" never matches.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim s = CType(obj, String)                        '比較のため文字列に変換
            If s = "" Then Return False                       '空文字なら常にFalse
            If xml = s Then                                   'xmlの中の文字列が全部同じならTrue
                Return True
            Else
                Return False
            End If
        End Function
    End Structure
    Public Structure nsstructure
        Public on1 As Integer
        Public ns As NetworkStream
        Public jk_number As Integer
        Public startt As Integer
        Public endt As Integer
        Public sid As Integer
        Public uid As String
        Public title As String
        Public jklfilename As String
    End Structure
    Public ns_volume = 30
    ''' <summary>
    ''' A VB array bound is the last index, so with ns_volume at 30, ns and ns_e each have 31 slots,
    ''' 0 to 30.
    ''' </summary>
    Public ns(ns_volume) As nsstructure
    Public ns_e(ns_volume) As Integer                      'アレイに登録（1）していればomittedを増やさない
    Public past_comment As Integer = -10
    Public nicojk_url As String = "http://jk.nicovideo.jp"       'ニコニコ実況のアドレス（NicojHLS.iniのnicojk_urlで変更）
    ''' <summary>
    ''' Stays Nothing unless read_ini finds the key; set_parameter then puts the single default 5 in
    ''' it.
    ''' </summary>
    Public edcb_flag13_ng() As Integer                         'エラー番組を拒否するリスト
End Module
