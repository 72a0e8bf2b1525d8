#pragma warning disable 1591

namespace MiteRio
{
    /// <summary>
    /// 受注明細表(LU06)：条件指定(FRM_LU06_002.vb)
    /// </summary>

    public partial class FRM_LU06_002
    {
    }
}

#pragma warning restore 1591
