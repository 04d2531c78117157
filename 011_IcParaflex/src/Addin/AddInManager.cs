/*
 * Hosts a COM-visible add-in for IronCAD whose ribbon commands act on the active scene's selected
 * elements. The constructor loads three configuration objects. VersionValidation stores a support
 * code in m_SupportVersion, and every update handler enables its command only while that code is
 * -1 and the integration flag holds. Each click handler calls a public command method. Those
 * methods share one path: require a host application, re-run the integration check, resolve an
 * owner window, collect elements through Utilities, set a wait cursor and hand the list to a
 * worker. Exceptions inside a command end in a message box, except in the combo handler, which
 * writes them to the console.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using IcParaflex.Addin.BitmapFromResources;
using IcParaflex.Addin.Configuration;
using IcParaflex.Addin.Custom;
using IcParaflex.Addin.Properties;
using interop.ValvaVik;
using Microsoft.Win32;
using OKEQuery;
using IcParaflex.Custom;

namespace IcParaflex.Addin
{
    [Guid("7EF3E52C-A529-4C61-82CE-B997471770DD")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("IcParaFlex.Addin.AddInManager")]
    [ComVisible(true)]
    public partial class AddInManager : IZAddinServer
    {
        /// <summary>
        /// Site supplied by the host. When set, IronCADApp returns its Application and ignores
        /// m_IronCADApp.
        /// </summary>
        private ZAddinSite zAddinSite = null;
        /// <summary>
        /// Consulted by IronCADApp only while zAddinSite is null.
        /// </summary>
        private IZBaseApp m_IronCADApp = null;//only use when launch from exe

        // ribbonButtons
        private ZCommandHandler addOnButtonPanelManager = null;
        /// <summary>
        /// Each OnUpdate and OnClick handler below tests its own field for null first, so a command
        /// whose handler was never assigned is neither enabled nor run.
        /// </summary>
        private ZCommandHandler addOnButtonConvertToPanel = null;
        private ZCommandHandler addOnButtonLibrary = null;
        private ZCommandHandler addOnButtonApplyDrill = null;
        private ZCommandHandler addOnButtonRemoveDrill = null;
        private ZCommandHandler addOnButtonUpdatePatterns = null;
        private ZCommandHandler addOnButtonCamExport = null;
        private ZCommandHandler addOnButtonHWDrill = null;
        /// <summary>
        /// Carries only the enabled state of the tool combo. The items shown in it live in
        /// izRibbonCadTool1.
        /// </summary>
        private ZCommandHandler addOnComboCadTool = null;

        // Private fields
        private int m_SupportVersion = 0;
        /// <summary>
        /// Read only by the pattern-update command, which needs a value of at least 24. With the
        /// default 0 that command stays disabled. m_SupportVersion above also starts at 0 rather
        /// than -1, so every command stays disabled until VersionValidation stores -1.
        /// </summary>
        private int m_ApplicationVersion = 0;
        /// <summary>
        /// Cleared by ValidateParaflexIntegration when its scene query throws. The command methods
        /// here re-run that check only while the flag is true, so once it drops to false they leave
        /// it false and the update handlers keep the commands disabled.
        /// </summary>
        private bool m_ValidParaflexIntegration = true;
        /// <summary>
        /// Passed as the include-assembly argument of GetSelectedElementList by the export, panel
        /// manager and convert commands. The pattern update passes false instead.
        /// </summary>
        private bool m_IncludeAssembly = true;

        /// <summary>
        /// Item list of the tool combo. AddOnComboCadTool_OnUpdate fills it through PopulateCadTool
        /// whenever it is empty, so it must be assigned before that handler first runs.
        /// </summary>
        IZRibbonComboBox izRibbonCadTool1;

        /// <summary>
        /// Must be read before the two configuration objects below are built, because both take it
        /// in their constructors.
        /// </summary>
        private ConfigurationLocation m_ConfigurationLocation = null;
        private IcParaflexConfiguration m_IcParaflexConfiguration = null;
        private CadToolConfiguration m_CadToolConfiguration = null;

        /// <summary>
        /// Builds and reads the three configurations in dependency order. The workers later receive
        /// m_IcParaflexConfiguration, and PopulateCadTool reads both of the other two
        /// configurations.
        /// </summary>
        public AddInManager()
        {
            try
            {
                m_ConfigurationLocation = new ConfigurationLocation();
                m_ConfigurationLocation.ReadConfigurationFile();
                m_IcParaflexConfiguration = new IcParaflexConfiguration(m_ConfigurationLocation);
                m_IcParaflexConfiguration.ReadConfigurationFile();
                m_CadToolConfiguration = new CadToolConfiguration(m_ConfigurationLocation);
                m_CadToolConfiguration.ReadConfigurationFile();
                m_ValidParaflexIntegration = true;
            }
            catch (Exception ex)
            {
                string errorText = string.Format(CultureInfo.CurrentCulture,
                Resources.UnknownError, ex.Message);
                // Uses the native message box with no owner window and with the object's type name
                // as caption, because no host frame is known yet at construction time.
                NativeMethods.MessageBox(IntPtr.Zero, errorText, this.ToString(),
                    0x00052030u);
                return;
            }
        }

        /// <summary>
        /// Resolves the host application for every command: the add-in site first, then the
        /// directly set instance, otherwise null. Each command method throws when this is null.
        /// </summary>
        public IZBaseApp IronCADApp
        {
            get
            {
                if (zAddinSite != null)
                {
                    return zAddinSite.Application;
                }
                else if (m_IronCADApp != null)
                {
                    return m_IronCADApp;
                }
                return null;
            }
        }

        /// <summary>
        /// Parses the host version, reads a per-version "Version" registry stamp, and writes the
        /// current time back when the stamp is older. It then picks a support code and stores it in
        /// m_SupportVersion. Codes: -1 supported, 1 stamp not older than now, 2 version 24 past its
        /// start date, 3 version 25 past its end date, 4 version below 24 or above 25, 5 version
        /// string not numeric. Any positive code also shows the UnsupportedVersion box. The return
        /// value is the parsed version, not the code.
        /// </summary>
        public int VersionValidation()
        {
            int retValue = -1;
            // A fixed culture makes parsing independent of the user's regional separators.
            CultureInfo ciCurr = new CultureInfo("en-GB");
            // Replaced on every path before use. Each registry failure case substitutes the same
            // fallback constant.
            long lastRecord = -1;

            // When parsing fails, eVersionNo is left at 0, and that 0 is what the method returns
            // alongside code 5.
            if (Int32.TryParse(IronCADApp.ApplicationVersion, NumberStyles.Number, ciCurr, out int eVersionNo))
            {
                // nowUtc is both compared against the stored stamp and written back as the next
                // stamp, so each run that passes the comparison records its own time.
                long nowUtc, startDate, endDate = 0;
                nowUtc = DateTime.UtcNow.ToFileTimeUtc();

                {
                    // For version 25 this yields the key path ending in "IRONCAD
                    // 25.0\Applications\Paraflex". Each host version therefore keeps its own
                    // stamp.
                    string keyName = string.Format(CultureInfo.CurrentCulture,
                        @"HKEY_CURRENT_USER\SOFTWARE\IronCAD\IRONCAD {0}.0\Applications\{1}", eVersionNo, "Paraflex");

                    object objValue = null;
                    try
                    {
                        // Registry.GetValue returns null when the key itself is missing and
                        // returns the supplied default when only the value is missing. Both cases
                        // end in the same fallback.
                        objValue = Registry.GetValue(keyName, "Version", 116444736000000000L);
                        if (objValue == null)
                        {
                            lastRecord = 116444736000000000L;
                        }
                        else
                            lastRecord = (long)objValue;
                    }
                    catch (NullReferenceException nullex)
                    {
                        lastRecord = 116444736000000000L;
                    }
                    catch (Exception ex)
                    {
                        // Any other failure also falls back to the constant. One example is a
                        // stored value of another registry kind, where the unboxing cast to long
                        // throws.
                        lastRecord = 116444736000000000L;
                    }
                    // A stored zero is treated like a missing value.
                    if (lastRecord == 0)
                        lastRecord = 116444736000000000L;
                }

                // Both numbers go through the same DateTime constructor, so the comparison below
                // orders the raw values.
                DateTime nowTimeUTC = new DateTime(nowUtc);
                DateTime lastRecordTimeUTC = new DateTime(lastRecord);
                // When the stamp is not older than now, for example after the clock was set back,
                // none of this block runs and the code becomes 1.
                if (nowTimeUTC > lastRecordTimeUTC)
                {
                    // Written as QWord so the next read unboxes as long and avoids the fallback
                    // path.
                    Registry.SetValue(string.Format(CultureInfo.CurrentCulture,
                        @"HKEY_CURRENT_USER\SOFTWARE\IronCAD\IRONCAD {0}.0\Applications\{1}", eVersionNo, "Paraflex"),
                        "Version", nowUtc, RegistryValueKind.QWord);

                    //EOS notification starts from 1 month earlier
                    //start date 30 September 2023
                    startDate = 133405919990000000;
                    //end date 30 September 2024
                    endDate = 133722143990000000;

                    DateTime startDatetime = new DateTime(startDate);
                    DateTime endDatetime = new DateTime(endDate);

                    // The countdown warning applies to versions 24 and 25 only. It shows the
                    // remaining days rounded down, so 12.7 days left displays as 12.
                    if (eVersionNo == 24)
                    {
                        if ((startDatetime - nowTimeUTC).TotalDays < 30)
                        {
                            _ = MessageBox.Show(string.Format(CultureInfo.CurrentCulture,
                            Resources.EndOfsupport, Math.Floor((startDatetime - nowTimeUTC).TotalDays)),
                            "Calronia Paraflex Pro", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                    else if (eVersionNo == 25)
                    {
                        if ((endDatetime - nowTimeUTC).TotalDays < 30)
                        {
                            _ = MessageBox.Show(string.Format(CultureInfo.CurrentCulture,
                            Resources.EndOfsupport, Math.Floor((endDatetime - nowTimeUTC).TotalDays)),
                            "Calronia Paraflex Pro", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }

                    // Outside 24 and 25 the code is 4 no matter the date. For 24 or 25 before the
                    // cutoff the code stays -1, which enables the commands.
                    if (eVersionNo < 24)
                    {
                        retValue = 4;
                    }
                    else if (eVersionNo == 24)
                    {
                        if (nowTimeUTC > startDatetime)
                        {
                            retValue = 2;
                        }
                    }
                    else if (eVersionNo == 25)
                    {
                        if (nowTimeUTC > endDatetime)
                        {
                            retValue = 3;
                        }
                    }
                    else if (eVersionNo > 25)
                    {
                        retValue = 4;
                    }
                }
                else
                {
                    retValue = 1;
                }
            }
            else
            {
                retValue = 5;
            }
        
            m_SupportVersion = retValue;
            // Only positive codes reach the user here. -1 passes silently.
            if (retValue > 0)
            {
                _ = MessageBox.Show(string.Format(CultureInfo.CurrentCulture,
                    Resources.UnsupportedVersion, retValue),
                    "Calronia ParaFlex START", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
            // Callers that need the support code read m_SupportVersion instead of this return
            // value.
            return eVersionNo;
        }

        /// <summary>
        /// Resets the flag to true, then asks the scene query component for the type of the first
        /// top-level element. Any exception clears the flag and warns about multiple host
        /// instances. That includes an active document that is not a scene document, where the cast
        /// throws. An empty scene skips the query and passes.
        /// </summary>
        private void ValidateParaflexIntegration()
        {
            m_ValidParaflexIntegration = true;
            try
            {
                IZSceneDoc izSceneDoc = (IZSceneDoc)IronCADApp.ActiveDoc;
                if (izSceneDoc.GetChildrenElementsCount() > 0)
                {
                    IZElement izElement1 = izSceneDoc.GetFirstChild();
                    new OKEQuery.OKEQuery().getOikemaElementType(izElement1);
                }
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show("Paraflex integration requires one single IronCAD instance\r\r\n" +
                    "Please close all running IronCAD instances and start one instance of IronCAD to enable Paraflex intergration.",
                    "Paraflex", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                m_ValidParaflexIntegration = false;
            }
        }
        public string AssemblyVersion
        {
            get
            {
                string fileVersion = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).FileVersion;
                string assemblyBuildVersion = Assembly.GetExecutingAssembly().GetName().Version.MinorRevision.ToString();
                return "[v" + fileVersion + " build " + assemblyBuildVersion + "]";
            }
        }
        #region Button events

        /// <summary>
        /// Each update handler enables its command only when the integration check has not failed
        /// and VersionValidation stored -1.
        /// </summary>
        private void AddOnButtonPanelManager_OnUpdate()
        {
            if (addOnButtonPanelManager != null)
            {
                addOnButtonPanelManager.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        /// <summary>
        /// Each click handler only guards on its own field. The public method it calls repeats the
        /// host and integration checks and reports its own errors.
        /// </summary>
        private void AddOnButtonPanelManager_OnClick()
        {
            if (addOnButtonPanelManager != null)
            {
                OpenPanelManager();
            }
        }

        private void AddOnButtonConvertToPanel_OnUpdate()
        {
            if (addOnButtonConvertToPanel != null)
            {
                addOnButtonConvertToPanel.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonConvertToPanel_OnClick()
        {
            if (addOnButtonConvertToPanel != null)
            {
                ConvertToPanel();
            }
        }

        private void AddOnButtonLibrary_OnUpdate()
        {
            if (addOnButtonLibrary != null)
            {
                addOnButtonLibrary.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonLibrary_OnClick()
        {
            if (addOnButtonLibrary != null)
            {
                OpenLibrary();
            }
        }

        private void AddOnButtonApplyDrill_OnUpdate()
        {
            if (addOnButtonApplyDrill != null)
            {
                addOnButtonApplyDrill.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonApplyDrill_OnClick()
        {
            if (addOnButtonApplyDrill != null)
            {
                ApplyDrill();
            }
        }

        private void AddOnButtonRemoveDrill_OnUpdate()
        {
            if (addOnButtonRemoveDrill != null)
            {
                addOnButtonRemoveDrill.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonRemoveDrill_OnClick()
        {
            if (addOnButtonRemoveDrill != null)
            {
                RemoveDrill();
            }
        }

        private void AddOnButtonUpdatePatterns_OnUpdate()
        {
            if (addOnButtonUpdatePatterns != null)
            {
                // Adds a host-version floor on top of the usual checks. The default
                // m_ApplicationVersion of 0 keeps this button disabled.
                addOnButtonUpdatePatterns.Enabled = m_ApplicationVersion >= 24 && m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonUpdatePatterns_OnClick()
        {
            if (addOnButtonUpdatePatterns != null)
            {
                UpdatePatterns();
            }
        }

        private void AddOnButtonCamExport_OnUpdate()
        {
            if (addOnButtonCamExport != null)
            {
                addOnButtonCamExport.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonCamExport_OnClick()
        {
            if (addOnButtonCamExport != null)
            {
                ExportCam();
            }
        }

        private void AddOnButtonHWDrill_OnUpdate()
        {
            if (addOnButtonHWDrill != null)
            {
                addOnButtonHWDrill.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;
            }
        }

        private void AddOnButtonHWDrill_OnClick()
        {
            if (addOnButtonHWDrill != null)
            {
                SetHWDrill();
            }
        }

        #endregion  // Button events

        #region Combobox events

        /// <summary>
        /// Also refills the combo whenever it holds no items. If both configuration flags read by
        /// PopulateCadTool are off, nothing is inserted and the refill is attempted again on every
        /// update.
        /// </summary>
        private void AddOnComboCadTool_OnUpdate()
        {
            if (addOnComboCadTool != null)
            {
                addOnComboCadTool.Enabled = m_ValidParaflexIntegration && m_SupportVersion == -1;

                if (izRibbonCadTool1.Count == 0)
                {
                    PopulateCadTool();
                }
            }
        }

        /// <summary>
        /// Tags each selected feature element with the chosen tool code after a "|". Any existing
        /// suffix from the first "|" onward is dropped first. Position 0 only strips the suffix, so
        /// "Side|X" becomes "Side". A higher position appends the code returned by
        /// Utilities.GetCadToolFromComboList. A negative position means the selection was
        /// cancelled.
        /// </summary>
        private void AddOnComboCadTool_OnComboBoxSelectItem(int pos, string bstrItem, out bool pvbOverride)
        {
            // The host's own selection handling is never overridden.
            pvbOverride = false;

            try
            {
                // This throw and any later failure end in the catch below, which only writes to
                // the console, so the user sees nothing.
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // The frame's window handle is preferred as owner. The desktop handle is used when
                // the frame is missing or reports a zero handle. The command methods below resolve
                // their owner the same way.
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                // if user cancels, do nothing.
                if (pos < 0)
                {
                    // The cancel check comes after the integration check, so even a cancelled
                    // selection can clear the integration flag.
                    return;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                IZSceneDoc izSceneDoc = (IZSceneDoc)IronCADApp.ActiveDoc;

                //get selected element list here
                List<IZElement> elementList = Utilities.GetElementListForFeatures(izSceneDoc);
                // Requires at least one feature element. An empty list and a null list both end
                // here with the cursor reset.
                if (elementList == null || elementList.Count == 0)
                {
                    System.Windows.Forms.Application.UseWaitCursor = false;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                    System.Windows.Forms.MessageBox.Show(Resources.SelectHWDrillFeature, Resources.DialogTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }

                foreach (IZElement izElement in elementList)
                {
                    Utilities.GetCadToolFromElementName(izElement.Name);
                    string cadToolCode = Utilities.GetCadToolFromComboList(bstrItem);
                    // Cuts at the first "|", so a name with several bars keeps only the part
                    // before the first one.
                    if (izElement.Name.ToLower().Contains("|"))
                        izElement.Name = izElement.Name.Substring(0, izElement.Name.IndexOf("|"));
                    if (pos > 0)
                    {
                        izElement.Name = izElement.Name + "|" + cadToolCode;
                    }
                    // Browser, document and graphics are refreshed once per element, so the tree
                    // and view follow every rename.
                    izSceneDoc.UpdateBrowser(0u);
                    izSceneDoc.Update();
                    izSceneDoc.UpdateGraphics(0u);
                }

                System.Windows.Forms.Application.UseWaitCursor = false;
            }
            catch (System.Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        #endregion //Combobox events

        /// <summary>
        /// Depth-first walk that appends every assembly, part or macro below izElement to
        /// izElementList. A child is skipped, together with its subtree, when GetStateStatus
        /// returns true for the default state value. A child whose internally linked copies include
        /// another element already in the list is not added again, so a linked group contributes
        /// one entry. The walk still descends into it.
        /// </summary>
        internal void CallRecursiveElement(IZElement izElement, List<IZElement> izElementList)
        {
            if (izElement == null) return;

            if (izElement.Type == (eZElementType.ID_ELEMENT_ASSEMBLY) || izElement.Type == (eZElementType.ID_ELEMENT_PART) || izElement.Type == (eZElementType.ID_ELEMENT_MACRO))
            {
                if (izElement.GetChildrenCount() > 0)
                {
                    int count = 0;
                    object obj;
                    IZElement izChildElement;
                    ZArray zArray = izElement.GetChildrenZArray();
                    zArray.Count(out count);
                    for (int i = 0; i < count; i++)
                    {
                        zArray.Get(i, out obj);
                        izChildElement = obj as IZElement;
                        if (!izChildElement.GetStateStatus(default(eZElementState)))
                        {
                            if (izChildElement.Type == (eZElementType.ID_ELEMENT_ASSEMBLY) || izChildElement.Type == (eZElementType.ID_ELEMENT_PART) || izChildElement.Type == (eZElementType.ID_ELEMENT_MACRO))
                            {
                                //these are the same count for situations where no linked elements exist
                                IZSceneElement childSceneElement = (IZSceneElement)izChildElement;
                                // A count of 0 or 1 is clamped to 1, so the linked-element scan
                                // below runs only when real links exist.
                                int childLinkCount = childSceneElement.GetInternallyLinkedElementsCount() > 1 ? childSceneElement.GetInternallyLinkedElementsCount() : 1;

                                bool exists = false;
                                if (childLinkCount > 1)
                                {
                                    foreach (IZElement childLinkEle in (Array)childSceneElement.GetInternallyLinkedElements())
                                    {
                                        for (int idx = 0; idx < izElementList.Count; idx++)
                                        {
                                            // Matches on Id but ignores the child's own Id,
                                            // because the child appears among its own linked
                                            // elements.
                                            if (izElementList[idx].Id == childLinkEle.Id && izChildElement.Id != childLinkEle.Id)
                                            {
                                                exists = true;
                                                break;
                                            }
                                        }

                                        if (exists)
                                            break;
                                    }
                                }

                                if (!exists)
                                    izElementList.Add(izChildElement);

                                // Recursion happens whether or not the child was added, so
                                // elements nested under a skipped linked copy are still collected.
                                CallRecursiveElement(izChildElement, izElementList);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fills the tool combo only when both export flags are set in the configuration. Each item
        /// is formatted as a two-digit index in brackets, then the code and the description, so
        /// index 3 gets the prefix "[03]". The first item is selected afterwards. The catch
        /// rethrows, so failures reach the calling update handler unchanged.
        /// </summary>
        internal void PopulateCadTool()
        {
            try
            {
                if (m_IcParaflexConfiguration.ShowParaFlexExportButtons && m_IcParaflexConfiguration.ShowParaFlexExportCADTools)
                {
                    for (int i = 0; i < m_CadToolConfiguration.CadToolItems.Count; i++)
                    {
                        this.izRibbonCadTool1.InsertItem(i, string.Format("[{0:00}] {1} - {2}",
                            i, m_CadToolConfiguration.CadToolItems[i].Code, m_CadToolConfiguration.CadToolItems[i].Discription));
                    }
                    izRibbonCadTool1.CurSel = 0;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
        #region Methods

        /// <summary>
        /// Collects the selection, including assemblies according to m_IncludeAssembly, and passes
        /// it to ExportCam. Only a null list is rejected with a message. A non-null empty list is
        /// handed to Export as is.
        /// </summary>
        public void ExportCam()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                List<IZElement> izElementList = Utilities.GetSelectedElementList((IZSceneDoc)IronCADApp.ActiveDoc, m_IncludeAssembly);

                // Cursor.Current changes the cursor at once. UseWaitCursor keeps it for the
                // application's forms until it is set back to false after the export.
                Cursor.Current = Cursors.WaitCursor;
                System.Windows.Forms.Application.UseWaitCursor = true;

                ExportCam exportCam = new ExportCam(m_IcParaflexConfiguration);
                if (izElementList != null)
                {
                    exportCam.Export(izElementList);
                }
                else
                {
                    _ = MessageBox.Show(Resources.SelectElementsToExport, Resources.ExportCAM, MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }

                System.Windows.Forms.Application.UseWaitCursor = false;
                exportCam = null;
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.ExportCAM, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Refreshes the document before reading the drill selection so the list matches the
        /// current model. A null list is rejected. Any non-null list, even an empty one, goes to
        /// Drilling.ApplyDrill with the shared configuration.
        /// </summary>
        public void ApplyDrill()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                IZSceneDoc izSceneDoc = (IZSceneDoc)IronCADApp.ActiveDoc;
                izSceneDoc.Update();

                //get selected element list here
                List<IZElement> izElementList = Utilities.GetSelectedElementListForHWDrill(izSceneDoc);
                if (izElementList == null)
                {
                    System.Windows.Forms.Application.UseWaitCursor = false;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                    _ = MessageBox.Show(Resources.SelectPartOrAssembly, Resources.DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                Cursor.Current = Cursors.WaitCursor;
                System.Windows.Forms.Application.UseWaitCursor = true;

                Drilling drilling = new Drilling(m_IcParaflexConfiguration);
                drilling.ApplyDrill(izElementList);
                System.Windows.Forms.Application.UseWaitCursor = false;
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.ApplyDrill, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Same flow as ApplyDrill, but without a selection check. The list from
        /// GetSelectedElementListForHWDrill reaches Drilling.RemoveDrill exactly as returned.
        /// </summary>
        public void RemoveDrill()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                IZSceneDoc izSceneDoc = (IZSceneDoc)IronCADApp.ActiveDoc;
                izSceneDoc.Update();

                //get selected element list here
                List<IZElement> izElementList = Utilities.GetSelectedElementListForHWDrill(izSceneDoc);

                Cursor.Current = Cursors.WaitCursor;
                System.Windows.Forms.Application.UseWaitCursor = true;

                Drilling drilling = new Drilling(m_IcParaflexConfiguration);
                drilling.RemoveDrill(izElementList);
                System.Windows.Forms.Application.UseWaitCursor = false;
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.RemoveDrill, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Needs no owner window or selection. After the host and integration checks it only opens
        /// the material library.
        /// </summary>
        public void OpenLibrary()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                Library library = new Library();
                library.OpenLibraryMaterial();
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.OpenLibraryManager, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Opens the panel manager only when the selection resolves to exactly one element. Zero or
        /// two or more selected elements show the SelectOnePanel notice instead.
        /// </summary>
        public void OpenPanelManager()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                List<IZElement> izElementList = Utilities.GetSelectedElementList((IZSceneDoc)IronCADApp.ActiveDoc, m_IncludeAssembly);
                if (izElementList == null || izElementList.Count != 1)
                {
                    _ = MessageBox.Show(Resources.SelectOnePanel, Resources.OpenPanelManager, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    PanelManager panelManager = new PanelManager();
                    panelManager.OpenPanelManager(izElementList);
                }
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.OpenPanelManager, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Uses the same one-element rule as OpenPanelManager before converting the element through
        /// ConvertToPanel.
        /// </summary>
        public void ConvertToPanel()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                List<IZElement> izElementList = Utilities.GetSelectedElementList((IZSceneDoc)IronCADApp.ActiveDoc, m_IncludeAssembly);
                if (izElementList == null || izElementList.Count != 1)
                {
                    _ = MessageBox.Show(Resources.SelectOnePanel, Resources.SelectOneConvertPanel, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    ConvertToPanel convertPanel = new ConvertToPanel();
                    convertPanel.Convert(izElementList);
                }
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.OpenPanelManager, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Collects the selection without assemblies by passing false, rejects a null list, and
        /// then passes both the list and the scene document to UpdatePatterns. The document is
        /// passed along with the list.
        /// </summary>
        public void UpdatePatterns()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                IZSceneDoc izSceneDoc = (IZSceneDoc)IronCADApp.ActiveDoc;

                //get selected element list here
                List<IZElement> izElementList = Utilities.GetSelectedElementList(izSceneDoc, false);
                if (izElementList == null)
                {
                    System.Windows.Forms.Application.UseWaitCursor = false;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                    _ = MessageBox.Show(Resources.SelectPartOrAssembly, Resources.DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                Cursor.Current = Cursors.WaitCursor;
                System.Windows.Forms.Application.UseWaitCursor = true;

                UpdatePatterns updatePatterns = new UpdatePatterns(m_IcParaflexConfiguration);
                updatePatterns.ApplyUpdatePatterns(izElementList, izSceneDoc);
                System.Windows.Forms.Application.UseWaitCursor = false;
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.ApplyDrill, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Collects feature elements the same way as the tool combo and requires at least one. It
        /// then applies the drilling through CadTooling with the shared configuration and the scene
        /// document.
        /// </summary>
        public void SetHWDrill()
        {
            try
            {
                if (IronCADApp == null)
                {
                    throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "izBaseApp"));
                }

                // Validate Paraflex integration
                if (m_ValidParaflexIntegration)
                {
                    ValidateParaflexIntegration();
                }

                // Get desktop window
                IntPtr hwndFrame = NativeMethods.GetDesktopWindow();
                IZFrame izFrame = IronCADApp.Frame;
                IntPtr hwndParent = IntPtr.Zero;

                if (izFrame != null)
                {
                    hwndParent = (IntPtr)izFrame.HWND;
                }

                NativeMethods.WindowHandle windowHandle;
                if (hwndParent == IntPtr.Zero)
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndFrame);
                }
                else
                {
                    windowHandle = new NativeMethods.WindowHandle(hwndParent);
                }

                IZSceneDoc izSceneDoc = (IZSceneDoc)IronCADApp.ActiveDoc;

                //get selected element list here
                List<IZElement> izElementList = Utilities.GetElementListForFeatures(izSceneDoc);
                if (izElementList == null || izElementList.Count == 0)
                {
                    System.Windows.Forms.Application.UseWaitCursor = false;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                    _ = MessageBox.Show(Resources.SelectHWDrillFeature, Resources.DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                Cursor.Current = Cursors.WaitCursor;
                System.Windows.Forms.Application.UseWaitCursor = true;

                CadTooling cadTooling = new CadTooling(m_IcParaflexConfiguration);
                cadTooling.ApplyHWDrill(izElementList, izSceneDoc);
                System.Windows.Forms.Application.UseWaitCursor = false;
            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(ex.Message, Resources.ApplyDrill, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        #endregion // Methods
    }
}
