namespace IcParaflex.Addin.Custom
{
    #region

    using System.Collections.Generic;
    using IcParaflex.Addin.Configuration;
    using interop.ValvaVik;

    #endregion

    /// <summary>
    /// Applies and removes the drillings of the listed elements through OKEQuery. With
    /// DrillPanelsOnly set only panels are drilled; an empty list drills the whole scene.
    /// </summary>
    public class Drilling
    {
        private readonly IcParaflexConfiguration m_Configuration;

        public Drilling(IcParaflexConfiguration configuration)
        {
            m_Configuration = configuration;
        }

        public void ApplyDrill(List<IZElement> izElementList)
        {
            OKEQuery.OKEQuery okeQuery = new OKEQuery.OKEQuery();

            if (izElementList.Count == 0)
            {
                okeQuery.ApplyDrill();
                return;
            }

            foreach (IZElement izElement in izElementList)
            {
                if (m_Configuration.DrillPanelsOnly && !Utilities.IsOikemaPanel(izElement, okeQuery))
                {
                    continue;
                }

                okeQuery.ApplyDrill(izElement);
            }
        }

        public void RemoveDrill(List<IZElement> izElementList)
        {
            OKEQuery.OKEQuery okeQuery = new OKEQuery.OKEQuery();

            foreach (IZElement izElement in izElementList)
            {
                if (izElement != null)
                {
                    okeQuery.RemoveDrill(izElement);
                }
            }
        }
    }
}
