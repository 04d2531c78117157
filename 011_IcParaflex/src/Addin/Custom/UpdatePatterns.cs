namespace IcParaflex.Addin.Custom
{
    #region

    using System.Collections.Generic;
    using IcParaflex.Addin.Configuration;
    using interop.ValvaVik;

    #endregion

    /// <summary>
    /// Recomputes count and spacing of the patterns named with a pattern code: the listed patterns
    /// themselves and those inside the listed assemblies and parts.
    /// </summary>
    public class UpdatePatterns
    {
        private readonly IcParaflexConfiguration m_Configuration;

        public UpdatePatterns(IcParaflexConfiguration configuration)
        {
            m_Configuration = configuration;
        }

        public void ApplyUpdatePatterns(List<IZElement> izElementList, IZSceneDoc izSceneDoc)
        {
            foreach (IZElement izElement in izElementList)
            {
                if (izElement.Type == eZElementType.zPattern)
                {
                    Utilities.UpdatePattern(izElement, izSceneDoc);
                }
                else
                {
                    Utilities.CallRecursiveUpdatePatterns(izElement, izSceneDoc);
                }
            }

            izSceneDoc.Update();
        }
    }
}
