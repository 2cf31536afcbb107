''' <summary>
''' engineのレスポンスデータ
''' </summary>
Public Class EngineResultDTO

    ''' <summary>
    ''' 物件ID
    ''' </summary>
    Public Property CPROPERTY_ID As String

    ''' <summary>
    ''' 物件名称
    ''' </summary>
    Public Property CPROPERTY_NAME As String

    ''' <summary>
    ''' 取引コード
    ''' </summary>
    Public Property CTRANSACTION_CODE As String

    ''' <summary>
    ''' 文書発行日
    ''' </summary>
    Public Property CREFERENCE_DATE As String

    ''' <summary>
    ''' 文書発行番号
    ''' </summary>
    Public Property CREFERENCE_NO As String

    ''' <summary>
    ''' ユニットタイプ
    ''' </summary>
    Public Property CUNIT_TYPE As String

    ''' <summary>
    ''' 新テナントID
    ''' </summary>
    Public Property CTENANT_ID As String

    ''' <summary>
    ''' 新テナント担当者
    ''' </summary>
    Public Property CPIC_NAME As String

    ''' <summary>
    ''' 新テナント連絡先
    ''' </summary>
    Public Property CPHONE_NO As String

    ''' <summary>
    ''' 案件ステータス
    ''' </summary>
    Public Property CTRANSACTION_STATUS As String

    ''' <summary>
    ''' 案件ステータス名
    ''' </summary>
    Public Property CTRANSACTION_STATUS_NAME As String

    ''' <summary>
    ''' 却下理由
    ''' </summary>
    Public Property CREJECT_REASON As String

    ''' <summary>
    ''' 作業ステータス
    ''' </summary>
    Public Property CWORKING_STATUS As String


    ''' <summary>
    ''' 作業ステータス名
    ''' </summary>
    Public Property CWORKING_STATUS_NAME As String

    ''' <summary>
    ''' 契約条件
    ''' </summary>
    Public Property CTERMCONDITION As String

    ''' <summary>
    ''' 工事予定日（開始）
    ''' </summary>
    Public Property CWORK_SCH_DATE_FROM As String

    ''' <summary>
    ''' 工事予定日（終了）
    ''' </summary>
    Public Property CWORK_SCH_DATE_TO As String


    ''' <summary>
    ''' 工事予定時間（開始）
    ''' </summary>
    Public Property CWORK_SCH_TIME_FROM As String

    ''' <summary>
    ''' 工事予定時間（終了）
    ''' </summary>
    Public Property CWORK_SCH_TIME_TO As String

    ''' <summary>
    ''' 工事業社名
    ''' </summary>
    Public Property CVENDOR_NAME As String

    ''' <summary>
    ''' 工事業社PIC
    ''' </summary>
    Public Property CVENDOR_PIC As String

    ''' <summary>
    ''' 工事業社連絡先
    ''' </summary>
    Public Property CVENDOR_PHONE_NO As String

    ''' <summary>
    ''' 新テナント補充名
    ''' </summary>
    Public Property CTENANT_NAME As String

    ''' <summary>
    ''' 新テナントオーナー承認日
    ''' </summary>
    Public Property CTENANT_APPR_DATE As String

    ''' <summary>
    ''' お客様用途
    ''' </summary>
    Public Property COVT_FOR As String

    ''' <summary>
    ''' お客様用途名
    ''' </summary>
    Public Property COVT_FOR_NAME As String

    ''' <summary>
    ''' お客様ゾーン
    ''' </summary>
    Public Property COVT_ZONE As String

    ''' <summary>
    ''' お客様事業内容
    ''' </summary>
    Public Property COVT_DESC As String

    ''' <summary>
    ''' 外片QRコード
    ''' </summary>
    Public Property CFORM_QR_CODE As String

    ''' <summary>
    ''' 建物ID
    ''' </summary>
    Public Property CBUILDING_ID As String

    ''' <summary>
    ''' 建物名
    ''' </summary>
    Public Property CBUILDING_NAME As String

    ''' <summary>
    ''' フロアID
    ''' </summary>
    Public Property CFLOOR_ID As String

    ''' <summary>
    ''' フロア名称
    ''' </summary>
    Public Property CFLOOR_NAME As String

    ''' <summary>
    ''' ユニットID
    ''' </summary>
    Public Property CUNIT_ID As String

    ''' <summary>
    ''' ユニットタイプ名
    ''' </summary>
    Public Property CUNIT_TYPE_NAME As String

    ''' <summary>
    ''' 契約書番号
    ''' </summary>
    Public Property CAGGREEMENT_NO As String

    ''' <summary>
    ''' ストラータ・ストラタ使用料
    ''' </summary>
    Public Property CSTRATA_STATUS As String

    ''' <summary>
    ''' 賃貸条件
    ''' </summary>
    Public Property CLEASE_STATUS As String

End Class
