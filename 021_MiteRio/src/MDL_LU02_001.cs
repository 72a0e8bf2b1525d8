namespace MiteRio
{
    /// <summary>
    /// 入金明細表（LU02）の集計の型。画面 FRM_LU02_001 は項目の宣言だけで、一覧・集計の処理はここにない。
    /// </summary>
    public static class MDL_LU02_001
    {
        /// <summary>出力する列の１つ</summary>
        public struct CellDef
        {
        }

        /// <summary>キーごとの合計</summary>
        public struct KeiStruct
        {
        }
    }
}
