namespace IcParaflex.Addin.Custom
{
    #region

    using System;
    using System.Collections.Generic;
    using IcParaflex.Addin.Configuration;
    using interop.ValvaVik;

    #endregion

    /// <summary>
    /// Applies and removes the drillings of the listed elements through OKEQuery. With
    /// DrillPanelsOnly set only panels are drilled, those inside a listed assembly included; an
    /// empty list drills the whole scene.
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
            ApplyDrill(izElementList, okeQuery, okeQuery.ApplyDrill);
        }

        /// <summary>
        /// The drilling with each element drilled by applyDrill (null for the whole scene).
        /// </summary>
        internal void ApplyDrill(List<IZElement> izElementList, OKEQuery.OKEQuery okeQuery, Action<IZElement> applyDrill)
        {
            if (izElementList.Count == 0)
            {
                applyDrill(null);
                return;
            }

            foreach (IZElement izElement in izElementList)
            {
                if (!m_Configuration.DrillPanelsOnly)
                {
                    applyDrill(izElement);
                    continue;
                }

                // Of an assembly handed over (a cabinet, or the scene's when nothing is selected)
                // the panels inside are drilled.
                List<IZElement> elements = new List<IZElement> { izElement };
                Utilities.CallRecursiveElement(izElement, elements);
                foreach (IZElement element in elements)
                {
                    if (Utilities.IsOikemaPanel(element, okeQuery))
                    {
                        applyDrill(element);
                    }
                }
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
