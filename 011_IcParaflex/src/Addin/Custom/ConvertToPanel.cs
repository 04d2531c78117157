namespace IcParaflex.Addin.Custom
{
    #region

    using System.Collections.Generic;
    using interop.ValvaVik;

    #endregion

    /// <summary>
    /// Makes a generic panel of the one selected element through OKEQuery.
    /// </summary>
    public class ConvertToPanel
    {
        public void Convert(List<IZElement> izElementList)
        {
            new OKEQuery.OKEQuery().CreateGenericPanel(izElementList[0]);
        }
    }
}
