namespace IcParaflex.Addin.Custom
{
    #region

    using System.Collections.Generic;
    using IcParaflex.Addin.Configuration;
    using interop.ValvaVik;

    #endregion

    /// <summary>
    /// Marks the listed features as hardware drills: "HWDrill " goes in front of the name, so a
    /// CAD tool after "|" stays; a feature that already carries the mark is left as it is.
    /// </summary>
    public class CadTooling
    {
        private readonly IcParaflexConfiguration m_Configuration;

        public CadTooling(IcParaflexConfiguration configuration)
        {
            m_Configuration = configuration;
        }

        public void ApplyHWDrill(List<IZElement> izElementList, IZSceneDoc izSceneDoc)
        {
            foreach (IZElement izElement in izElementList)
            {
                if (!izElement.Name.ToLower().Contains("hwdrill"))
                {
                    izElement.Name = "HWDrill " + izElement.Name;
                }
            }

            izSceneDoc.UpdateBrowser(0u);
            izSceneDoc.Update();
            izSceneDoc.UpdateGraphics(0u);
        }
    }
}
