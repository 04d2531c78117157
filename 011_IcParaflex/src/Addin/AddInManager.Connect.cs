/*
 * Connects the add-in to the host. InitSelf stores the site, keeps the result of the version check
 * and takes the ribbon bar of the scene environment. It creates one command handler per command,
 * places it on the ribbon as a button and attaches its update and click handlers. The CAM export
 * button is added only when ShowParaFlexExportButtons is set. The HW drill button and the CAD tool
 * combo also need ShowParaFlexExportCADTools. m_IcParaflexConfiguration must be loaded before
 * InitSelf reads it. DeInitSelf detaches each handler that was created and clears every field, so
 * a later InitSelf builds the controls anew.
 */
namespace IcParaflex.Addin
{
    using IcParaflex.Addin.BitmapFromResources;
    using interop.ValvaVik;

    /// <summary>
    /// The host's add-in connection: InitSelf keeps the site, runs the version check and puts the
    /// commands and the CAD-tool combo on the scene ribbon; DeInitSelf takes them off again.
    /// </summary>
    public partial class AddInManager
    {
        public void InitSelf(ZAddinSite piAddinSite)
        {
            // Stored first, because AddButton creates its handlers through zAddinSite.
            zAddinSite = piAddinSite;
            // The version check runs before any ribbon control is created, and its result is kept
            // in m_ApplicationVersion.
            m_ApplicationVersion = VersionValidation();

            IZEnvironment izEnvironment = IronCADApp.EnvironmentMgr.get_Environment(eZEnvType.Z_ENV_SCENE);
            ZRibbonBar zRibbonBar = izEnvironment.GetRibbonBar(eZRibbonBarType.Z_RIBBONBAR);

            addOnButtonPanelManager = AddButton(zRibbonBar, "IcParaflex.PanelManager", "Panel Manager", "Edit the selected panel");
            addOnButtonPanelManager.OnUpdate += AddOnButtonPanelManager_OnUpdate;
            addOnButtonPanelManager.OnClick += AddOnButtonPanelManager_OnClick;

            addOnButtonConvertToPanel = AddButton(zRibbonBar, "IcParaflex.ConvertToPanel", "Convert to Panel", "Convert the selected part to a generic panel");
            addOnButtonConvertToPanel.OnUpdate += AddOnButtonConvertToPanel_OnUpdate;
            addOnButtonConvertToPanel.OnClick += AddOnButtonConvertToPanel_OnClick;

            addOnButtonLibrary = AddButton(zRibbonBar, "IcParaflex.Library", "Library", "Open the material library");
            addOnButtonLibrary.OnUpdate += AddOnButtonLibrary_OnUpdate;
            addOnButtonLibrary.OnClick += AddOnButtonLibrary_OnClick;

            addOnButtonApplyDrill = AddButton(zRibbonBar, "IcParaflex.ApplyDrill", "Apply Drill", "Drill the selection, or the whole scene");
            addOnButtonApplyDrill.OnUpdate += AddOnButtonApplyDrill_OnUpdate;
            addOnButtonApplyDrill.OnClick += AddOnButtonApplyDrill_OnClick;

            addOnButtonRemoveDrill = AddButton(zRibbonBar, "IcParaflex.RemoveDrill", "Remove Drill", "Remove the drill holes of the selection");
            addOnButtonRemoveDrill.OnUpdate += AddOnButtonRemoveDrill_OnUpdate;
            addOnButtonRemoveDrill.OnClick += AddOnButtonRemoveDrill_OnClick;

            addOnButtonUpdatePatterns = AddButton(zRibbonBar, "IcParaflex.UpdatePatterns", "Update Patterns", "Recompute the patterns named with a pattern code");
            addOnButtonUpdatePatterns.OnUpdate += AddOnButtonUpdatePatterns_OnUpdate;
            addOnButtonUpdatePatterns.OnClick += AddOnButtonUpdatePatterns_OnClick;

            if (m_IcParaflexConfiguration.ShowParaFlexExportButtons)
            {
                addOnButtonCamExport = AddButton(zRibbonBar, "IcParaflex.CamExport", "CAM Export", "Export the selection to CAM files " + AssemblyVersion);
                addOnButtonCamExport.OnUpdate += AddOnButtonCamExport_OnUpdate;
                addOnButtonCamExport.OnClick += AddOnButtonCamExport_OnClick;

                if (m_IcParaflexConfiguration.ShowParaFlexExportCADTools)
                {
                    addOnButtonHWDrill = AddButton(zRibbonBar, "IcParaflex.HWDrill", "HW Drill", "Mark the selected features as hardware drills");
                    addOnButtonHWDrill.OnUpdate += AddOnButtonHWDrill_OnUpdate;
                    addOnButtonHWDrill.OnClick += AddOnButtonHWDrill_OnClick;

                    // The combo box has to exist before its OnUpdate handler runs, since that
                    // handler fills it.
                    addOnComboCadTool = zAddinSite.CreateCommandHandler("IcParaflex.CadTool", "CAD Tool", "CAD tool of the selected features", "CAD tool of the selected features",
                        RibbonBitmap.Picture(16), RibbonBitmap.Picture(32));
                    // The combo width comes from the configuration, and izRibbonCadTool1 keeps the
                    // ribbon combo so that it can be cleared in DeInitSelf.
                    izRibbonCadTool1 = zRibbonBar.AddComboBox(addOnComboCadTool.ControlDescriptor, m_IcParaflexConfiguration.CADToolsWidth);
                    addOnComboCadTool.OnUpdate += AddOnComboCadTool_OnUpdate;
                    addOnComboCadTool.OnComboBoxSelectItem += AddOnComboCadTool_OnComboBoxSelectItem;
                }
            }
        }

        public void DeInitSelf()
        {
            // Each block is guarded because the export controls exist only when the configuration
            // flags were set. The guards also cover a DeInitSelf call without a prior InitSelf.
            if (addOnButtonPanelManager != null)
            {
                addOnButtonPanelManager.OnUpdate -= AddOnButtonPanelManager_OnUpdate;
                addOnButtonPanelManager.OnClick -= AddOnButtonPanelManager_OnClick;
            }

            if (addOnButtonConvertToPanel != null)
            {
                addOnButtonConvertToPanel.OnUpdate -= AddOnButtonConvertToPanel_OnUpdate;
                addOnButtonConvertToPanel.OnClick -= AddOnButtonConvertToPanel_OnClick;
            }

            if (addOnButtonLibrary != null)
            {
                addOnButtonLibrary.OnUpdate -= AddOnButtonLibrary_OnUpdate;
                addOnButtonLibrary.OnClick -= AddOnButtonLibrary_OnClick;
            }

            if (addOnButtonApplyDrill != null)
            {
                addOnButtonApplyDrill.OnUpdate -= AddOnButtonApplyDrill_OnUpdate;
                addOnButtonApplyDrill.OnClick -= AddOnButtonApplyDrill_OnClick;
            }

            if (addOnButtonRemoveDrill != null)
            {
                addOnButtonRemoveDrill.OnUpdate -= AddOnButtonRemoveDrill_OnUpdate;
                addOnButtonRemoveDrill.OnClick -= AddOnButtonRemoveDrill_OnClick;
            }

            if (addOnButtonUpdatePatterns != null)
            {
                addOnButtonUpdatePatterns.OnUpdate -= AddOnButtonUpdatePatterns_OnUpdate;
                addOnButtonUpdatePatterns.OnClick -= AddOnButtonUpdatePatterns_OnClick;
            }

            if (addOnButtonCamExport != null)
            {
                addOnButtonCamExport.OnUpdate -= AddOnButtonCamExport_OnUpdate;
                addOnButtonCamExport.OnClick -= AddOnButtonCamExport_OnClick;
            }

            if (addOnButtonHWDrill != null)
            {
                addOnButtonHWDrill.OnUpdate -= AddOnButtonHWDrill_OnUpdate;
                addOnButtonHWDrill.OnClick -= AddOnButtonHWDrill_OnClick;
            }

            if (addOnComboCadTool != null)
            {
                addOnComboCadTool.OnUpdate -= AddOnComboCadTool_OnUpdate;
                addOnComboCadTool.OnComboBoxSelectItem -= AddOnComboCadTool_OnComboBoxSelectItem;
            }

            // Clearing every reference, the site included, releases the host objects. Any later
            // use of AddButton then needs a new InitSelf.
            addOnButtonPanelManager = null;
            addOnButtonConvertToPanel = null;
            addOnButtonLibrary = null;
            addOnButtonApplyDrill = null;
            addOnButtonRemoveDrill = null;
            addOnButtonUpdatePatterns = null;
            addOnButtonCamExport = null;
            addOnButtonHWDrill = null;
            addOnComboCadTool = null;
            izRibbonCadTool1 = null;
            zAddinSite = null;
        }

        /// <summary>
        /// The tooltip is passed as both description texts. Both pictures are blank 16 and 32 pixel
        /// bitmaps and may be null where the platform has no COM pictures.
        /// </summary>
        private ZCommandHandler AddButton(ZRibbonBar zRibbonBar, string id, string name, string tooltip)
        {
            ZCommandHandler zCommandHandler = zAddinSite.CreateCommandHandler(id, name, tooltip, tooltip, RibbonBitmap.Picture(16), RibbonBitmap.Picture(32));
            zRibbonBar.AddButton(zCommandHandler.ControlDescriptor);
            return zCommandHandler;
        }
    }
}
