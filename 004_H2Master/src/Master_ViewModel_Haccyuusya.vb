''' <summary>
''' Builds the string lists offered as choices by combo boxes, each list starting with an empty
''' entry. Most lists are fixed literals. The 歩掛年月, 適用年月 and 地区 lists also append the distinct 対応表名
''' values loaded through a new H2Classes.ViewModel.ViewModel_Haccyuusya. KisoTanka_Saiyou_ComboList
''' merges entries from 単価区分_対応表 with extra labels chosen by the unit-price type name. Every getter
''' builds a fresh list on each read, so callers may change the result without affecting later
''' reads. On any failure a getter writes the message to the event log and the file log taken from
''' Application.Current.Properties, then throws an ApplicationException carrying only that message.
''' </summary>
Public Class Master_ViewModel_Haccyuusya
    ''' <summary>
    ''' Shared objects are looked up by key in Application.Current.Properties once, while the
    ''' instance is being constructed. TryCast leaves a field Nothing when the key is missing or
    ''' holds another type, so the application must store these objects before creating this class.
    ''' </summary>
    Private Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)

    ''' <summary>
    ''' The event log and the file log below are what every Catch block in this class writes to, so
    ''' both must be present before any getter fails.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    'List(<string>)
    Friend ReadOnly Property 表示設定_ルール_ComboList As List(Of String)
        Get
            ' The Try follows the same pattern as the other getters. A failure is logged to both
            ' logs as a Warning with event id 1, then rethrown as an ApplicationException that
            ' keeps the message but not the original exception type or stack.
            Try
                ' A new List is made from the array literal on each read, and the order of the
                ' literal is the order of the returned list.
                Return {
                            "",
                            "広島県2014/07以前63パッケージ版_2014/08以降209(207)パッケージ版",
                            "広島市2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版",
                            "広島市水道2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版",
                            "三原市_単価適用日_2016/04以降319パッケージ版",
                            "福山市_単価適用日_2016/04以降319パッケージ版",
                            "岡山歩掛25年度以前63パッケージ版_26年度以降209(207)パッケージ版",
                            "国交省2015/10以前209(207)パッケージ版_2015/10以降319パッケージ版",
                            "上水早着版",
                            "長崎県_207P版",
                            "単価適用日_4月1日固定"
                            }.ToList
            Catch ex As Exception
                ' The event log is written first, so if that call itself throws, the file log
                ' entry is skipped and the new exception propagates instead of the
                ' ApplicationException.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property 経費区分_絞込キーワード_ルール_ComboList As List(Of String)
        Get
            Try
                Return {
                            "",
                            "広島市上水_201506以降"
                            }.ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property 特殊設定_ComboList As List(Of String)
        Get
            Try
                Return {
                            "",
                            "全国"
                            }.ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property BugakariNengetuRule_ComboList As List(Of String)
        Get
            Try
                ' The first entry is the empty choice. Every later entry is a rule label returned
                ' verbatim, with no trimming or translation.
                Return {"",
                        "画面指定",
                        "[単価適用日]が4月以降の場合は同年度、4月より前の場合は前年度",
                        "[単価適用日]が4月以降の場合は前年度、4月より前の場合は前々年度",
                        "[単価適用日]が4月以降の場合は前年度、4月より前の場合は前々年度_建築_小田原市",
                        "[単価適用日]が6月以降の場合は同年度、6月より前の場合は前年度",
                        "[単価適用日]が7月以降の場合は同年度、7月より前の場合は前年度",
                        "[単価適用日]が7月以降の場合は同年度、7月より前の場合は前年度_神奈川県",
                        "[単価適用日]が7月以降の場合は同年度、7月より前の場合は前年度_小田原市水道",
                        "[単価適用日]が8月以降の場合は同年度、8月より前の場合は前年度",
                        "[単価適用日]が9月以降の場合は同年度、9月より前の場合は前年度",
                        "[単価適用日]が10月以降の場合は同年度、10月より前の場合は前年度",
                        "[単価適用日]が10月以降の場合は同年度、10月より前の場合は前年度_2",
                        "[単価適用日]が10月以降の場合は同年度、10月より前の場合は前年度_東京都水道局",
                        "[単価適用日]が11月以降の場合は同年度、11月より前の場合は前年度",
                        "[単価適用日]が11月以降の場合は同年度、11月より前の場合は前年度_2",
                        "新年度適用月_2015年度以降6月_2014年以前8月",
                        "新年度適用月_2015年度以降6月_2014年以前8月_呉市水道",
                        "新年度適用月_2016年以降10月_2015年度6月_2014年以前8月",
                        "国交省",
                        "広島市委託",
                        "呉市上下水道局",
                        "大阪府",
                        "大阪府枚方市"
                        }.ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property 歩掛年月ルール_ComboList As List(Of String)
        Get
            Try
                ' Two fixed entries come first, then the table names. Distinct applies only to the
                ' queried names, so a table named like a fixed entry would still appear twice.
                Dim lst = New List(Of String)
                lst.Add("")
                lst.Add("権限のある歩掛年月のみを表示")

                ' A fresh ViewModel_Haccyuusya is created and the table reloaded on every read of
                ' this property, so repeated reads repeat that work.
                Dim _lst歩掛年月対応表 = New H2Classes.ViewModel.ViewModel_Haccyuusya().Get_lst歩掛年月対応表("")
                ' Distinct keeps the first occurrence of each 対応表名 in table order. For example,
                ' names A, B, A give the choices A then B after the two fixed entries.
                For Each str As String In (From a As H2Classes.Model.Global_Const_発注者マスター.歩掛年月対応表 In _lst歩掛年月対応表
                                 Select a.対応表名).Distinct
                    lst.Add(str)
                Next
                Return lst
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The result depends on TankaSyuruiName. Rows of 単価区分_対応表 whose 単価種類名 equals it come first,
    ''' followed by fixed labels for the type names handled in the Select Case.
    ''' </summary>
    Friend ReadOnly Property KisoTanka_Saiyou_ComboList(TankaSyuruiName As String) As List(Of String)
        Get
            Try
                ' An ArrayList is used so Contains can skip repeated 単価区分名 values as they are
                ' added. The fixed labels in the Select Case are added without that check.
                Dim lst = New ArrayList
                lst.Add("")

                ' A new 単価区分_対応表 is built on every read, and its lst単価区分 is filtered by exact
                ' equality with TankaSyuruiName.
                Dim 単価区分 As New H2Classes.Model.単価区分_対応表
                For Each r In (From a In 単価区分.lst単価区分
                         Where a.単価種類名 = TankaSyuruiName _
                             )
                    If lst.Contains(r.単価区分名) = False Then lst.Add(r.単価区分名)
                Next

                ' Only the six listed type names add extra labels; any other name yields just the
                ' empty entry plus the matching table rows. For example, "基本単価(建築)" gives "", its
                ' matching 単価区分名 values, then one fixed label.
                Select Case TankaSyuruiName
                    Case "基本単価"
                        lst.Add("平成26年度4月1日以前[安値]、以降[平均]")
                        lst.Add("平成26年度10月1日以前[安値]、以降[平均]")
                        lst.Add("平成27年度07月1日以前[安値]、以降[平均]")
                        lst.Add("平成28年度4月1日以前[安値]、以降[平均]")
                        lst.Add("令和05年度5月1日以前[安値]、以降[平均]")
                        lst.Add("[安値]_無ければ[建設物価]")
                        lst.Add("[平均]_無ければ[建設物価]")
                    Case "基本単価(建築)"
                        lst.Add("平成28年度04月1日以前[建築安値]、以降[建築平均]")
                    Case "市場単価"
                        lst.Add("平成26年度4月1日以前[市場単価安値]、以降[市場単価平均]")
                        lst.Add("平成26年度10月1日以前[市場単価安値]、以降[市場単価平均]")
                        lst.Add("平成27年度07月1日以前[市場単価安値]、以降[市場単価平均]")
                        lst.Add("令和05年度5月1日以前[市場単価安値]、以降[市場単価平均]")
                        lst.Add("[市場単価安値]_無ければ[土木コスト情報]")
                        lst.Add("[市場単価平均]_無ければ[土木コスト情報]")
                    Case "市場単価(建築)"
                        lst.Add("平成28年度4月1日以前[市場単価建築安値]、以降[市場単価建築平均]")
                        lst.Add("令和05年度5月1日以前[市場単価建築安値]、以降[市場単価建築平均]")
                    Case "下水道協会損料"
                        lst.Add("平成27年度07月1日以前[協会最低価格]、以降[協会平均価格]")
                        lst.Add("平成27年度07月1日以前[協会最低価格]、以降[協会平均価格]、平成28年度1月以降[協会最低価格]")
                        lst.Add("令和05年度5月1日以前[協会最低価格]、以降[協会平均価格]")
                    Case "建設物価下水道損料"
                        lst.Add("平成27年度07月1日以前[下水安値]、以降[下水平均]")
                        lst.Add("令和05年度5月1日以前[下水安値]、以降[下水平均]")
                End Select

                ' ToArray(GetType(String)) requires every element to be a String; otherwise it
                ' throws, and the Catch logs and rethrows. The typed array is then turned into the
                ' List returned to the caller.
                Return CType(lst.ToArray(GetType(String)), String()).ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property KisoTanka_TekiyouNengetu_ComboList As List(Of String)
        Get
            Try
                ' Fixed labels come first, and the names from 単価適用日対応表 are appended after them,
                ' keeping the order in which they were added.
                Dim lst = New List(Of String)
                lst.Add("")
                lst.Add("")
                lst.Add("[単価適用日]と同年同月")
                lst.Add("[単価適用日]と同年前月")
                lst.Add("[単価適用日]と同年同月、ない場合は直近月")
                lst.Add("2018年4月の時は1月、ほかは[単価適用日]と同年同月、ない場合は直近月")
                lst.Add("[単価適用日]の同年度の4月")
                lst.Add("[単価適用日]の前年度の4月")
                lst.Add("[単価適用日]の同年度の最新")
                lst.Add("[単価適用日]の前年度の最新")
                lst.Add("[単価適用日]の前年度同月")
                lst.Add("[単価適用日]の前年度同月、ない場合は直近月")
                lst.Add("[単価適用日]の前年度の1月、R0603以前の場合は[単価適用日]の同年度の4月")
                lst.Add("[単価適用日]の前年度の3月、R0603以前の場合は[単価適用日]の同年度の4月")
                lst.Add("歩掛年度内で最新単価")
                lst.Add("最新単価")
                lst.Add("歩掛_単価適用日の古い日付の年度内で最新単価")
                lst.Add("歩掛年度内で最新単価、歩掛年度内にない場合は直近月")
                lst.Add("[単価適用日]が1～2月の場合は3月")
                lst.Add("[単価適用日]が4～6月の場合は4月、7～9月の場合は7月、10～3月の場合は10月")
                lst.Add("[単価適用日]が4～6月・7～9月・10～12・1～3月でそれぞれ開始月を採用")
                lst.Add("[単価適用日]が7～9月の場合は7月、10～6月の場合は10月")
                lst.Add("[単価適用日]が4～6月の場合は1月、7～9月の場合は4月、10～12月の場合は7月、1～3月の場合は10月")
                lst.Add("[単価適用日]が4～6月の場合は1月、7～9月の場合は4月、10～12月の場合は7月、1～3月の場合は10月_R0406以前の場合は直近月")
                lst.Add("[単価適用日]が4～6月の場合は1月、7～9月の場合は7月、10～3月の場合は10月")
                lst.Add("[単価適用日]が5～6月の場合は4月、7～9月の場合は7月、10～12月の場合は10月、1～4月の場合は1月_R0505以前の場合は4～6月の場合は1月、7～9月の場合は7月、10～3月の場合は10月_佐賀県")
                lst.Add("[単価適用日]が5～7月の場合は4月、8～10月の場合は7月、11～1月の場合は10月、2～4月の場合は1月")
                lst.Add("[単価適用日]が7～9月の場合は7月、10～12月の場合は10月、1～6月の場合は1月_R0605以前の場合は5～6月の場合は4月、7～9月の場合は7月、10～12月の場合は10月、1～4月の場合は1月_R0505以前の場合は4～6月の場合は1月、7～9月の場合は7月、10～3月の場合は10月_佐賀県")
                lst.Add("[単価適用日]が3～4月の場合は10月、5～10月の場合は4月、11～2月の場合は10月")
                lst.Add("[単価適用日]が3～4月の場合は11月、5～10月の場合は4月、11～2月の場合は11月")
                lst.Add("[単価適用日]が4～8月の場合は3月、9～10月の場合は8月、11～12月の場合は10月、1～3月の場合は12月")
                lst.Add("[単価適用日]が4～9月の場合は3月(無い場合は4月)、10～3月の場合は9月(無い場合は10月)")
                lst.Add("[単価適用日]が4～9月の場合は4月、10～3月の場合は10月")
                lst.Add("[単価適用日]が3～5月の場合は1月、7～8月の場合は4月、9～11月の場合は7月、12～2月の場合は10月")
                lst.Add("[単価適用日]4～9月→同年度7月、10月～3月→同年度1月、ない場合は同年度4月,10月")
                lst.Add("[単価適用日]が5月以降は最新単価、R0504以前は歩掛年度内で最新単価_神奈川県")
                lst.Add("[単価適用日]と同年同月、同年10月があれば10月")

                lst.Add("広島市水道_平成28年度損料1")
                lst.Add("広島市水道_平成28年度損料2")
                lst.Add("広島県_損料")

                ' As with the 歩掛年月 list, the table is reloaded through a new ViewModel_Haccyuusya
                ' on each read and its distinct 対応表名 values are appended. A table name equal to a
                ' fixed label is not removed.
                Dim _lst単価適用日対応表 = New H2Classes.ViewModel.ViewModel_Haccyuusya().Get_lst単価適用日対応表("")
                For Each str As String In (From a As H2Classes.Model.Global_Const_発注者マスター.単価適用日対応表 In _lst単価適用日対応表
                                 Select a.対応表名).Distinct
                    lst.Add(str)
                Next

                Return lst
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property KisoTanka_Chiku_ComboList As List(Of String)
        Get
            ' The list is created before the Try, but all adds and the table load run inside it,
            ' so any failure still goes to both logs.
            Dim lst = New List(Of String)

            Try
                lst.Add("")
                lst.Add("画面指定")
                lst.Add("基準優先順_地区")
                lst.Add("権限有で確定")

                ' Four fixed choices precede the distinct names from 地区対応表, which is loaded anew
                ' on each read.
                Dim _lst地区対応表 = New H2Classes.ViewModel.ViewModel_Haccyuusya().Get_lst地区対応表("")
                For Each str As String In (From a As H2Classes.Model.Global_Const_発注者マスター.地区対応表 In _lst地区対応表
                                 Select a.対応表名).Distinct
                    lst.Add(str)
                Next

                Return lst
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The returned list holds only the empty choice, whatever TankaSyuruiNo is passed.
    ''' </summary>
    Friend ReadOnly Property SonryouTanka_Saiyou_ComboList(TankaSyuruiNo As Integer) As List(Of String)
        Get
            Try
                Return {
                            ""
                            }.ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property SonryouTanka_Chiku_ComboList As List(Of String)
        Get
            ' Offers the empty choice and the single "画面指定" option. KeisanSetteiRule_ComboList
            ' returns the same two entries as a separate list.
            Try
                Return {
                            "",
                            "画面指定"
                            }.ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property

    'List(<string>)
    Friend ReadOnly Property KeisanSetteiRule_ComboList As List(Of String)
        Get
            Try
                Return {
                            "",
                            "画面指定"
                            }.ToList
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw New ApplicationException(ex.Message)
            End Try
        End Get
    End Property


End Class
