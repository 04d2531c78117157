namespace IcParaflex.Addin.Custom
{
    #region

    using System.Collections.Generic;
    using interop.ValvaVik;

    #endregion

    /// <summary>
    /// Opens the panel editor on the one selected panel through OKEQuery.
    /// </summary>
    public class PanelManager
    {
        public void OpenPanelManager(List<IZElement> izElementList)
        {
            new OKEQuery.OKEQuery().OpenPanelManager(izElementList[0]);
        }
    }
}
