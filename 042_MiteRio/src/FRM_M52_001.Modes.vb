' Declares the private screen-mode values for this form: failed startup, list display and
' selection, and single-item display, add and edit states.
Option Explicit On

Imports GrapeCity.Win.ElTabelleJ
Imports System.Data.SqlTypes
Imports GrapeCity.Win.ElTabelleJ.Interop
Imports MiteRio.HBK_STRUCTURE

Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

    '''=========================================================
    ''' <summary>モード定数列挙型定義</summary>
    ''' <remarks></remarks>
    '''=========================================================
    Private Enum MyMode
        ''' <summary>
        ''' As the first member with no explicit value, InitErr is 0; each later member is one
        ''' higher, so inserting a member renumbers those after it.
        ''' </summary>
        InitErr                 '初期処理不正終了
        ItiranInit              '一覧初期表示中
        ItiranChanged           'ライン選択
        KobetuInit              '個別項目表示中
        KobetuAdd               '個別項目追加時
        KobetuEdit              '個別項目変更時
        KobetuEditChanged       '個別項目修正変更時
    End Enum


End Class
