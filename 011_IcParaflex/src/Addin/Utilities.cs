/*
 * Static helpers for a CAD add-in built on the interop.ValvaVik COM types. They gather elements
 * from the current selection or, when nothing is selected, from the scene's children, and they
 * read or write element custom properties. Most list builders share one rule: an element is
 * skipped when one of its internally linked elements is already listed under a different Id, and
 * CallRecursiveElement adds each element before its descendants. Other helpers rename a part's
 * features with an "OKENOT " prefix according to settings, and recompute a pattern's count and
 * spacing from a code held in the pattern's name. UpdatePattern reads the part size through
 * GetSizeBox and finishes with SetSuppressFirstAndLast, while CallRecursiveUpdatePatterns drives
 * it over a whole tree; no state is kept between calls.
 */
namespace IcParaflex.Addin
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;
    using System.Windows.Forms;
    using global::IcParaflex.Addin.Configuration;
    using global::IcParaflex.Addin.Properties;
    using interop.ValvaVik;
    using OKEQuery;

    /// <summary>
    /// Has no fields and only internal static methods, so it is used without an instance.
    /// </summary>
    public sealed class Utilities
    {
        /// <summary>
        /// Builds the list from the selection, in selection order. When includeAssembly is set,
        /// each selected assembly is followed by its visible assembly, part and sheet-metal
        /// descendants from CallRecursiveElement. With an empty selection the whole scene is taken
        /// from GetElementList instead. Selected elements themselves are added without any type,
        /// hidden or linked-copy test.
        /// </summary>
        internal static List<IZElement> GetSelectedElementList(IZSceneDoc izSceneDoc, bool includeAssembly)
        {
            IZSelectionMgr zSelectedElements = izSceneDoc.SelectionMgr;

            List<IZElement> izElementList = new List<IZElement>();

            if (zSelectedElements != null)
            {
                Array theSelectedElements = (Array)zSelectedElements.GetSelectedElements();
                if (theSelectedElements.Length == 0)
                {
                    // With nothing selected includeAssembly has no effect, since GetElementList
                    // recurses into every visible top-level child anyway.
                    izElementList = GetElementList(izSceneDoc);
                }
                else
                {
                    for (int iSelectIndex = 0; iSelectIndex < theSelectedElements.Length; iSelectIndex++)
                    {
                        IZElement theElement = (IZElement)theSelectedElements.GetValue(iSelectIndex);

                        izElementList.Add(theElement);

                        // With includeAssembly false, an assembly is listed alone, without its
                        // contents.
                        if (theElement.Type == eZElementType.zDoc && includeAssembly)
                        {
                            CallRecursiveElement(theElement, izElementList);
                        }
                    }
                }
            }

            // An empty result, including the case of a null SelectionMgr, comes back as null
            // rather than an empty list, so callers must test for null.
            if (izElementList.Count > 0)
            {
                return izElementList;
            }

            return null;
        }

        /// <summary>
        /// With a selection the selected elements are returned. With nothing selected the scene's
        /// assemblies with hwdrill parts are returned: a top-level one whose own parts have them,
        /// else what CallRecursiveElementForHWDrill finds below it. Linked copies of an element
        /// already listed are left out.
        /// </summary>
        internal static List<IZElement> GetSelectedElementListForHWDrill(IZSceneDoc izSceneDoc)
        {
            // Unlike GetSelectedElementList, this returns an empty list and never null.
            List<IZElement> theElementList = new List<IZElement>();

            IZSelectionMgr zSelectedElements = izSceneDoc.SelectionMgr;
            if (zSelectedElements != null)
            {
                Array sldSelectedElements = (Array)zSelectedElements.GetSelectedElements();
                // The flag decides both where elements come from and whether they are filtered:
                // selected elements are taken as they are, while scene children go through the
                // hwdrill search.
                bool bNoSelection = sldSelectedElements.Length == 0;

                if (bNoSelection)
                {
                    sldSelectedElements = (Array)izSceneDoc.GetChildElements();
                }

                // GetChildElements may yield no array, in which case the empty list is returned.
                if (sldSelectedElements == null)
                {
                    return theElementList;
                }

                for (int iSelectIndex = 0; iSelectIndex < sldSelectedElements.Length; iSelectIndex++)
                {
                    IZElement izElement = (IZElement)sldSelectedElements.GetValue(iSelectIndex);
                    IZSceneElement zCurrentSceneElement = (IZSceneElement)izElement;

                    bool bAlreadyExist = false;
                    // The count is clamped to at least 1, so both 0 and 1 mean the element has no
                    // other linked copies, and the scan below is skipped.
                    int internalLinkedElementsCount = zCurrentSceneElement.GetInternallyLinkedElementsCount() <= 1 ? 1 : zCurrentSceneElement.GetInternallyLinkedElementsCount();
                    if (internalLinkedElementsCount > 1)
                    {
                        foreach (IZElement linkedElement in (Array)zCurrentSceneElement.GetInternallyLinkedElements())
                        {
                            // A null entry ends the scan of the linked elements for this element.
                            if (linkedElement == null)
                            {
                                break;
                            }

                            for (int j = 0; j < theElementList.Count; j++)
                            {
                                // Linked-copy test: the element is dropped when one of its linked
                                // elements is already listed under another Id. For example, with
                                // linked elements of Id 5 and Id 9 where 5 was listed first,
                                // element 9 finds 5 in the list, and 5 differs from 9, so 9 is
                                // skipped. Element 5 never matches on its own Id.
                                if (theElementList[j].Id == linkedElement.Id && izElement.Id != linkedElement.Id)
                                {
                                    bAlreadyExist = true;
                                    break;
                                }
                            }

                            if (bAlreadyExist)
                            {
                                break;
                            }
                        }
                    }

                    // The skip applies to selected elements too, so selecting two linked copies
                    // yields only the first.
                    if (bAlreadyExist)
                    {
                        continue;
                    }

                    if (bNoSelection)
                    {
                        // A top-level assembly whose own parts carry an hwdrill feature is listed
                        // itself, once per Id, and is not searched further.
                        if (izElement.Type == eZElementType.zDoc && AssemblyHasPartsWithHWDrill(izElement))
                        {
                            if (theElementList.Find(element => element.Id == izElement.Id) != null)
                            {
                                continue;
                            }

                            theElementList.Add(izElement);
                            continue;
                        }

                        // Any other child, including a top-level part, goes to the recursive
                        // search at level 0, which returns at once for anything that is not an
                        // assembly.
                        CallRecursiveElementForHWDrill(izElement, theElementList, 0);
                    }
                    else
                    {
                        theElementList.Add(izElement);
                    }
                }
            }

            return theElementList;
        }

        /// <summary>
        /// Turns the selection, or the scene's children when nothing is selected, into assemblies.
        /// A selected part or sheet metal stands for its parent, and only assemblies are kept, each
        /// Id once and without linked copies. When no assembly results, the elements as picked are
        /// returned, and null when there were none at all.
        /// </summary>
        internal static List<IZElement> GetSelectedElementListForDrilling(IZSceneDoc izSceneDoc)
        {
            IZSelectionMgr zSelectedElements = izSceneDoc.SelectionMgr;
            List<IZElement> theElementList = new List<IZElement>();
            List<IZElement> theSelectedElementsList = new List<IZElement>();

            if (zSelectedElements != null)
            {
                Array theSelectedElements = (Array)zSelectedElements.GetSelectedElements();

                if (theSelectedElements.Length == 0)
                {
                    theSelectedElements = (Array)izSceneDoc.GetChildElements();
                }

                for (int iSelectIndex = 0; iSelectIndex < theSelectedElements.Length; iSelectIndex++)
                {
                    IZElement theCurElement = (IZElement)theSelectedElements.GetValue(iSelectIndex);
                    // The element is recorded as picked, before it may be replaced by its parent,
                    // so the fallback list holds what the user chose.
                    theSelectedElementsList.Add(theCurElement);

                    bool bAlreadyExist = false;
                    // Only one level is climbed, and only from parts and sheet metal; a selected
                    // feature stays a feature and so never reaches the assembly list.
                    if (theCurElement.Type == eZElementType.zPart || theCurElement.Type == eZElementType.zSheetMetal)
                    {
                        theCurElement = theCurElement.GetParent();
                    }

                    if (theCurElement.Type == eZElementType.zDoc)
                    {
                        IZSceneElement theSceneElement = (IZSceneElement)theCurElement;

                        // Same linked-copy test as in GetSelectedElementListForHWDrill.
                        if (theSceneElement.GetInternallyLinkedElementsCount() > 1)
                        {
                            foreach (IZElement theLinkedElement in (Array)theSceneElement.GetInternallyLinkedElements())
                            {
                                for (int k = 0; k < theElementList.Count; k++)
                                {
                                    if (theElementList[k].Id == theLinkedElement.Id && theCurElement.Id != theLinkedElement.Id)
                                    {
                                        bAlreadyExist = true;
                                        break;
                                    }
                                }

                                if (bAlreadyExist)
                                {
                                    break;
                                }
                            }
                        }

                        // The second check stops exact duplicates: selecting two parts of one
                        // assembly climbs to the same Id twice, and that assembly is added once.
                        if (!bAlreadyExist && theElementList.Find(element => element.Id == theCurElement.Id) == null)
                        {
                            theElementList.Add(theCurElement);
                        }
                    }
                }
            }

            if (theElementList.Count > 0)
            {
                return theElementList;
            }

            // This fallback is used when the selection held no assembly and no part or sheet metal
            // with an assembly parent.
            if (theSelectedElementsList.Count > 0)
            {
                return theSelectedElementsList;
            }

            return null;
        }

        /// <summary>
        /// Walks every visible top-level child of the scene. It returns the assemblies, parts and
        /// sheet metals among them together with their visible descendants of those types, depth
        /// first, with each element listed before its contents. Returns an empty list, not null,
        /// when there are none.
        /// </summary>
        internal static List<IZElement> GetElementList(IZSceneDoc izSceneDoc)
        {
            List<IZElement> theElementList = new List<IZElement>();
            if (izSceneDoc.GetChildrenElementsCount() > 0)
            {
                // GetNextChild takes no argument, so the loop depends on izSceneDoc holding its
                // place between GetFirstChild and the following GetNextChild calls.
                for (IZElement iElement = izSceneDoc.GetFirstChild(); iElement != null; iElement = izSceneDoc.GetNextChild())
                {
                    // A hidden top-level child is skipped along with its whole subtree.
                    if (!iElement.GetStateStatus(eZElementState.zHidden))
                    {
                        // Other visible types are not added, but they still reach
                        // CallRecursiveElement below, which returns for them at once.
                        if (iElement.Type == eZElementType.zDoc || iElement.Type == eZElementType.zPart || iElement.Type == eZElementType.zSheetMetal)
                        {
                            IZSceneElement theSceneElement = (IZSceneElement)iElement;
                            bool bAlreadyExist = false;

                            if (theSceneElement.GetInternallyLinkedElementsCount() > 1)
                            {
                                foreach (IZElement linkedElement in (Array)theSceneElement.GetInternallyLinkedElements())
                                {
                                    if (linkedElement == null)
                                    {
                                        break;
                                    }

                                    for (int j = 0; j < theElementList.Count; j++)
                                    {
                                        if (theElementList[j].Id == linkedElement.Id && iElement.Id != linkedElement.Id)
                                        {
                                            bAlreadyExist = true;
                                            break;
                                        }
                                    }

                                    if (bAlreadyExist)
                                    {
                                        break;
                                    }
                                }
                            }

                            if (!bAlreadyExist)
                            {
                                theElementList.Add(iElement);
                            }
                        }

                        // Recursion runs even when the element was skipped as a linked copy, so
                        // its children are still listed unless each one is itself a linked copy.
                        CallRecursiveElement(iElement, theElementList);
                    }
                }
            }

            return theElementList;
        }

        /// <summary>
        /// Collects features only, from the selection or, when nothing is selected, from the
        /// scene's direct children, without descending into any element. Each Id is kept once and
        /// linked copies are dropped. The result is empty, never null, when nothing qualifies.
        /// </summary>
        internal static List<IZElement> GetElementListForFeatures(IZSceneDoc izSceneDoc)
        {
            List<IZElement> theElementList = new List<IZElement>();
            IZSelectionMgr zSelectedElements = izSceneDoc.SelectionMgr;

            if (zSelectedElements != null)
            {
                Array sldSelectedElements = (Array)zSelectedElements.GetSelectedElements();

                if (sldSelectedElements.Length == 0)
                {
                    sldSelectedElements = (Array)izSceneDoc.GetChildElements();
                }

                // A null children array ends the search with the empty list.
                if (sldSelectedElements == null)
                {
                    return theElementList;
                }

                for (int iSelectIndex = 0; iSelectIndex < sldSelectedElements.Length; iSelectIndex++)
                {
                    IZElement izElement = (IZElement)sldSelectedElements.GetValue(iSelectIndex);
                    bool bAlreadyExist = false;

                    if (izElement.Type == eZElementType.zFeature)
                    {
                        IZSceneElement tempSceneElement = (IZSceneElement)izElement;

                        if (tempSceneElement.GetInternallyLinkedElementsCount() > 1)
                        {
                            foreach (IZElement innerElement in (Array)tempSceneElement.GetInternallyLinkedElements())
                            {
                                for (int j = 0; j < theElementList.Count; j++)
                                {
                                    if (theElementList[j].Id == innerElement.Id && izElement.Id != innerElement.Id)
                                    {
                                        bAlreadyExist = true;
                                        break;
                                    }
                                }

                                if (bAlreadyExist)
                                {
                                    break;
                                }
                            }
                        }

                        if (!bAlreadyExist && theElementList.Find(element => element.Id == izElement.Id) == null)
                        {
                            theElementList.Add(izElement);
                        }
                    }
                }
            }

            return theElementList;
        }

        /// <summary>
        /// Reads one custom property as text. Every return yields a string, with string.Empty
        /// standing for an element outside a part document, a missing property or a COMException.
        /// That lets callers such as CreateEdgeCode and GetParentProductLabel call methods on the
        /// result without a null test. A null element throws.
        /// </summary>
        internal static string GetCustomParameter(IZElement izElement, string customDataProperty)
        {
            if (izElement == null)
            {
                throw new ArgumentNullException(string.Format(CultureInfo.CurrentCulture, "no elementSelected"));
            }

            if (izElement.OwningDoc.Type != eZDocType.zPartDocument)
            {
                return string.Empty;
            }

            try
            {
                IZCustomPropMgr customPropMgr = izElement.get_CustomPropMgr(true);
                // GetPropertyIndex is consulted first, so a name that is not present gives
                // string.Empty without calling GetValueByName.
                if (customPropMgr != null && customPropMgr.Count > 0 && GetPropertyIndex(customPropMgr, customDataProperty) != -1)
                {
                    return customPropMgr.GetValueByName(customDataProperty).ToString();
                }
            }
            catch (COMException)
            {
                return string.Empty;
            }

            return string.Empty;
        }

        /// <summary>
        /// Replaces a custom property by removing any existing one with that name and then adding
        /// the new text; an empty text leaves the property removed. value must not be null, since
        /// its ToString is taken first. Unlike GetCustomParameter, it neither checks the owning
        /// document type nor catches COMException.
        /// </summary>
        internal static void SetCustomParameter(IZElement izElement, string customDataProperty, object value)
        {
            if (izElement == null)
            {
                throw new ArgumentException(string.Format(CultureInfo.CurrentCulture, "no elementSelected"));
            }

            string stringValue = value.ToString();
            IZCustomPropMgr customPropMgr = izElement.get_CustomPropMgr(true);

            if (GetPropertyIndex(customPropMgr, customDataProperty) != -1)
            {
                // Removing first means AddCustomProp never meets the name already present. For
                // example, a value of "" removes the property, and the step below adds nothing
                // back.
                customPropMgr.RemoveByName(customDataProperty);
            }

            if (!string.IsNullOrEmpty(stringValue))
            {
                customPropMgr.AddCustomProp(customDataProperty.ToString(), stringValue, true);
            }
        }

        /// <summary>
        /// Linear scan that returns the index of the first property whose name equals name exactly,
        /// case included, or -1 when there is none. The property values fetched alongside are not
        /// used.
        /// </summary>
        internal static int GetPropertyIndex(IZCustomPropMgr izCustomPropertyMgr, string name)
        {
            for (int i = 0; i < izCustomPropertyMgr.Count; i++)
            {
                string propName;
                object propValue;
                izCustomPropertyMgr.GetAt(i, out propName, out propValue);
                if (propName.Equals(name))
                {
                    return i;
                }
            }

            return -1;
        }

        /// <summary>
        /// Appends the visible assembly, part and sheet-metal descendants of izElement to
        /// izElementList, depth first, with each element before its own children; izElement itself
        /// is never added here. The walk does not go past hidden children or other element types,
        /// so nothing below them is listed.
        /// </summary>
        internal static void CallRecursiveElement(IZElement izElement, List<IZElement> izElementList)
        {
            if (izElement == null)
            {
                return;
            }

            if (izElement.Type != eZElementType.zDoc && izElement.Type != eZElementType.zPart && izElement.Type != eZElementType.zSheetMetal)
            {
                return;
            }

            if (izElement.GetChildrenCount() > 0)
            {
                int childCount = 0;
                object tempIzChild;
                IZElement izChild;

                IZArray izChildren = izElement.GetChildrenZArray();
                izChildren.Count(out childCount);

                for (int i = 0; i < childCount; i++)
                {
                    izChildren.Get(i, out tempIzChild);
                    izChild = tempIzChild as IZElement;

                    if (izChild.GetStateStatus(eZElementState.zHidden))
                    {
                        continue;
                    }

                    if (izChild.Type != eZElementType.zDoc && izChild.Type != eZElementType.zPart && izChild.Type != eZElementType.zSheetMetal)
                    {
                        continue;
                    }

                    IZSceneElement sceneElement = (IZSceneElement)izChild;
                    bool alreadyExist = false;

                    // The count is clamped to at least 1, as in GetSelectedElementListForHWDrill,
                    // so the linked-copy scan only runs for two or more linked elements.
                    int linkedElementCount = sceneElement.GetInternallyLinkedElementsCount() <= 1 ? 1 : sceneElement.GetInternallyLinkedElementsCount();
                    if (linkedElementCount > 1)
                    {
                        foreach (IZElement linkedElement in (Array)sceneElement.GetInternallyLinkedElements())
                        {
                            if (linkedElement == null)
                            {
                                break;
                            }

                            for (int j = 0; j < izElementList.Count; j++)
                            {
                                if (izElementList[j].Id == linkedElement.Id && izChild.Id != linkedElement.Id)
                                {
                                    alreadyExist = true;
                                    break;
                                }
                            }

                            if (alreadyExist)
                            {
                                break;
                            }
                        }
                    }

                    if (!alreadyExist)
                    {
                        izElementList.Add(izChild);
                    }

                    // The child is descended into even when it was skipped as a linked copy.
                    CallRecursiveElement(izChild, izElementList);
                }
            }
        }

        /// <summary>
        /// Searches an assembly's visible sub-assemblies for one whose own parts carry an hwdrill
        /// feature. It then lists the element on the path to that hit that sits directly under a
        /// top-level element. Sub-assemblies without such parts are searched in turn, and a call
        /// returns as soon as it adds an element. Non-assemblies, and assemblies that are linked
        /// copies of a listed element, end the call at once.
        /// </summary>
        internal static void CallRecursiveElementForHWDrill(IZElement izElement, List<IZElement> izElementList, int level)
        {
            if (izElement == null)
            {
                return;
            }

            if (izElement.Type != eZElementType.zDoc)
            {
                return;
            }

            IZSceneElement sceneElement = (IZSceneElement)izElement;
            bool alreadyExist = false;

            int internalLinkedElementsCount = sceneElement.GetInternallyLinkedElementsCount() <= 1 ? 1 : sceneElement.GetInternallyLinkedElementsCount();
            if (internalLinkedElementsCount > 1)
            {
                foreach (IZElement linkedElement in (Array)sceneElement.GetInternallyLinkedElements())
                {
                    if (linkedElement == null)
                    {
                        break;
                    }

                    for (int j = 0; j < izElementList.Count; j++)
                    {
                        if (izElementList[j].Id == linkedElement.Id && izElement.Id != linkedElement.Id)
                        {
                            alreadyExist = true;
                            break;
                        }
                    }

                    if (alreadyExist)
                    {
                        break;
                    }
                }
            }

            if (alreadyExist)
            {
                return;
            }

            if (izElement.GetChildrenCount() > 0)
            {
                int childCount = 0;
                object tempIzChild;
                IZElement izChild;
                IZArray izChildren = izElement.GetChildrenZArray();

                izChildren.Count(out childCount);

                level++;

                for (int i = 0; i < childCount; i++)
                {
                    izChildren.Get(i, out tempIzChild);
                    izChild = tempIzChild as IZElement;

                    if (izChild.GetStateStatus(eZElementState.zHidden))
                    {
                        continue;
                    }

                    if (izChild.Type != eZElementType.zDoc)
                    {
                        continue;
                    }

                    // Take the chain session, A, B, C, with hwdrill parts in C. Called on B,
                    // currentElement is B, whose grandparent is the session, so B is added. Called
                    // on A with B as the hit, A's parent is the session, so the hit is skipped.
                    // One level deeper, called on C with hit D, the loop climbs from C to B and
                    // adds B.
                    if (AssemblyHasPartsWithHWDrill(izChild))
                    {
                        IZElement currentElement = izChild.GetParent();

                        if (currentElement.GetParent().Type == eZElementType.zSession)
                        {
                            continue;
                        }

                        while (currentElement.GetParent().GetParent().Type != eZElementType.zSession)
                        {
                            currentElement = currentElement.GetParent();
                        }

                        // When that element is already listed, the loop goes on with the next
                        // child instead of returning.
                        if (izElementList.Find(element => element.Id == currentElement.Id) == null)
                        {
                            izElementList.Add(currentElement);
                            return;
                        }
                    }
                    else
                    {
                        // Only children without hwdrill parts are searched deeper; a hit child is
                        // not.
                        CallRecursiveElementForHWDrill(izChild, izElementList, ++level);
                    }
                }
            }
        }

        /// <summary>
        /// True only for an assembly that has a direct part or sheet-metal child, which in turn has
        /// a direct feature child whose lower-cased name contains "hwdrill", such as "HWDrill 8mm".
        /// Nested assemblies and hidden states are not looked at, and any non-assembly gives false.
        /// </summary>
        internal static bool AssemblyHasPartsWithHWDrill(IZElement izElement)
        {
            bool hasHWDrill = false;

            if (izElement.Type != eZElementType.zDoc)
            {
                return hasHWDrill;
            }

            int childCount = 0;
            object tempIzChild;
            IZElement izChild;
            IZArray izChildren = izElement.GetChildrenZArray();

            izChildren.Count(out childCount);

            for (int i = 0; i < childCount; i++)
            {
                izChildren.Get(i, out tempIzChild);
                izChild = tempIzChild as IZElement;

                if (izChild.Type != eZElementType.zPart && izChild.Type != eZElementType.zSheetMetal)
                {
                    continue;
                }

                int childCountChild = 0;
                object tempIzChildChild;
                IZElement izChildChild;
                IZArray izChildrenChild = izChild.GetChildrenZArray();

                izChildrenChild.Count(out childCountChild);

                for (int j = 0; j < childCountChild; j++)
                {
                    izChildrenChild.Get(j, out tempIzChildChild);
                    izChildChild = tempIzChildChild as IZElement;

                    if (izChildChild.Type != eZElementType.zFeature)
                    {
                        continue;
                    }

                    if (izChildChild.Name.ToLower().Contains("hwdrill"))
                    {
                        return hasHWDrill = true;
                    }
                }
            }

            return hasHWDrill;
        }

        /// <summary>
        /// Shows a modal folder picker and returns the chosen path, or string.Empty when the user
        /// cancels or no path is chosen. A null or empty title is replaced by a default prompt.
        /// </summary>
        internal static string FolderDialogBrowser(string title)
        {
            if (string.IsNullOrEmpty(title))
            {
                title = "Select folder";
            }

            FolderBrowserDialog folderDialog = new FolderBrowserDialog();
            folderDialog.Description = title;

            if (folderDialog.ShowDialog() == DialogResult.OK && !string.IsNullOrEmpty(folderDialog.SelectedPath))
            {
                return folderDialog.SelectedPath;
            }

            return string.Empty;
        }

        /// <summary>
        /// Replaces each character the platform forbids in file names or paths with "_", one for
        /// one, so the length is kept. For example, on Windows "a/b:c" becomes "a_b_c". elementName
        /// must not be null.
        /// </summary>
        internal static string ReplaceInvalidfileCharacters(string elementName)
        {
            string invalidChars = new string(Path.GetInvalidFileNameChars()) + new string(Path.GetInvalidPathChars());
            Regex r = new Regex($"[{Regex.Escape(invalidChars)}]");
            return r.Replace(elementName, "_");
        }

        /// <summary>
        /// True when the query classifies the element as Panel or GenericPanel; for other elements
        /// the query runs twice.
        /// </summary>
        internal static bool IsOikemaPanel(IZElement izElement, OKEQuery okeQuery)
        {
            if (okeQuery.getOikemaElementType(izElement) == OKEQuery.OikemaElementType.Panel
                || okeQuery.getOikemaElementType(izElement) == OKEQuery.OikemaElementType.GenericPanel)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Builds "EDGES:" followed by four two-character codes, in the order Border2, Border4,
        /// Border3, Border1. A property whose value is exactly "_" gives "--"; any other value,
        /// including a missing property read as string.Empty, gives that slot's code. For example,
        /// Border2 "_" with the rest set to anything else gives "EDGES:--L2W1W2".
        /// </summary>
        internal static string CreateEdgeCode(IZElement izElement)
        {
            string border2 = GetCustomParameter(izElement, "Border2");
            string border4 = GetCustomParameter(izElement, "Border4");
            string border3 = GetCustomParameter(izElement, "Border3");
            string border1 = GetCustomParameter(izElement, "Border1");

            border2 = border2.Equals("_") ? "--" : "L1";
            border4 = border4.Equals("_") ? "--" : "L2";
            border3 = border3.Equals("_") ? "--" : "W1";
            border1 = border1.Equals("_") ? "--" : "W2";

            return "EDGES:" + border2 + border4 + border3 + border1;
        }

        /// <summary>
        /// Returns the first entry of the internal link list when the element has at least one
        /// linked element, otherwise the element itself. Elements that are not scene elements come
        /// back unchanged.
        /// </summary>
        internal static IZElement GetMasterLinkedElement(IZElement izElement)
        {
            if (izElement is IZSceneElement linkedElement && linkedElement.GetInternallyLinkedElementsCount() >= 1)
            {
                return (IZElement)((Array)linkedElement.GetInternallyLinkedElements()).GetValue(0);
            }

            return izElement;
        }

        /// <summary>
        /// Checks CalroniaProcessId1 to CalroniaProcessId5 against the given ids; any non-empty
        /// ictb_Cnc property also counts as CNC.
        /// </summary>
        internal static bool IsCalroniaCncElement(IZElement izElement, List<int> CalroniaProcessId)
        {
            bool result = false;
            int tempProcessId;
            // Reads CalroniaProcessId1 to CalroniaProcessId5 in order and stops at the first value
            // that parses and is in the list. For example, a CalroniaProcessId3 of "12" with 12 in
            // the list returns true without reading 4 and 5. Empty or non-numeric values are
            // passed over.
            for (int i = 0; i < 5; i++)
            {
                string paramName = $"CalroniaProcessId{i + 1}";
                // paramName is reused to hold the property value.
                paramName = GetCustomParameter(izElement, paramName);

                if (int.TryParse(paramName, out tempProcessId) && CalroniaProcessId.Contains(tempProcessId))
                {
                    result = true;
                    break;
                }
            }

            // This fallback applies when no id matched. Since GetCustomParameter gives
            // string.Empty for elements outside a part document, those elements always end up
            // false.
            if (!result && !string.IsNullOrEmpty(GetCustomParameter(izElement, "ictb_Cnc")))
            {
                result = true;
            }

            return result;
        }

        /// <summary>
        /// For a part or sheet metal, prefixes "OKENOT " to the names of its direct child cut
        /// features, chamfers and blends. A name that already contains "oke" in any case is left as
        /// it is. That covers names already carrying the prefix, so a second run changes nothing.
        /// Other element types are ignored.
        /// </summary>
        internal static void SetOkeNOTForEdgebanding(IZElement izElement)
        {
            if (izElement == null || (izElement.Type != eZElementType.zSheetMetal && izElement.Type != eZElementType.zPart))
            {
                return;
            }

            List<IZElement> featureWithOKENOT = new List<IZElement>();

            if (izElement.GetChildrenCount() > 0)
            {
                // The children array is fetched once and indexed up to GetChildrenCount.
                Array theChildren = izElement.GetChildren();

                for (int index = 0; index < izElement.GetChildrenCount(); index++)
                {
                    IZElement item = (IZElement)theChildren.GetValue(index);

                    if (item.Type == eZElementType.zFeature)
                    {
                        if (((IZFeature)item).OperationType == eZOperationType.zCut && !item.Name.ToLower().Contains("oke"))
                        {
                            featureWithOKENOT.Add(item);
                            item.Name = "OKENOT " + item.Name;
                        }
                    }
                    else if (item.Type == eZElementType.zChamfer)
                    {
                        if (!item.Name.ToLower().Contains("oke"))
                        {
                            featureWithOKENOT.Add(item);
                            item.Name = "OKENOT " + item.Name;
                        }
                    }
                    else if (item.Type == eZElementType.zBlend && !item.Name.ToLower().Contains("oke"))
                    {
                        featureWithOKENOT.Add(item);
                        item.Name = "OKENOT " + item.Name;
                    }
                }
            }
        }

        /// <summary>
        /// Renames a part's or sheet metal's direct children for export. Cut features get the
        /// "OKENOT " prefix as in SetOkeNOTForEdgebanding, while chamfers and blends get it or lose
        /// it according to the configuration. Children are handled in their stored order, and that
        /// order matters: the CAD tool names checked for a chamfer or blend come only from the
        /// non-cut features placed before it.
        /// </summary>
        internal static void SetOkeNOTForExport(IZElement izElement, IcParaflexConfiguration configuration)
        {
            if (izElement == null || (izElement.Type != eZElementType.zSheetMetal && izElement.Type != eZElementType.zPart))
            {
                return;
            }

            List<IZElement> featureWithOKENOT = new List<IZElement>();
            List<string> cadToolNames = new List<string>();

            if (izElement.GetChildrenCount() > 0)
            {
                Array theChildren = izElement.GetChildren();

                for (int index = 0; index < izElement.GetChildrenCount(); index++)
                {
                    IZElement item = (IZElement)theChildren.GetValue(index);

                    if (item.Type == eZElementType.zFeature)
                    {
                        if (((IZFeature)item).OperationType == eZOperationType.zCut)
                        {
                            if (!item.Name.ToLower().Contains("oke"))
                            {
                                featureWithOKENOT.Add(item);
                                item.Name = "OKENOT " + item.Name;
                            }
                        }
                        else
                        {
                            // Tool names come from the "|" parts of the feature name, upper-cased
                            // by GetCadToolsFromElementName.
                            cadToolNames.AddRange(GetCadToolsFromElementName(item.Name));
                        }
                    }
                    else if (item.Type == eZElementType.zChamfer)
                    {
                        bool toBeIgnore = false;
                        foreach (var cadTool in cadToolNames)
                        {
                            // IgnoreChamferExportCadTool is one string, and Contains is a
                            // case-sensitive substring test. A tool "T12" is ignored when the
                            // setting holds "T12,T15", and also when it holds "T120". An empty
                            // tool name, from a feature name ending in "|", is contained in any
                            // string.
                            if (configuration.IgnoreChamferExportCadTool.Contains(cadTool))
                            {
                                toBeIgnore = true;
                                break;
                            }
                        }

                        // Exported when the setting is on and either no ignore string is set or no
                        // tool matches it.
                        if (configuration.ExportChamfer && (string.IsNullOrEmpty(configuration.IgnoreChamferExportCadTool)
                            || !toBeIgnore))
                        {
                            if (item.Name.ToLower().Contains("okenot"))
                            {
                                // The whole name is lower-cased when the marker is removed, so
                                // "OKENOT Chamfer1" becomes "chamfer1". Every occurrence of the
                                // marker is removed, not only a leading one.
                                item.Name = item.Name.ToLower().Replace("okenot", string.Empty).Trim();
                            }
                        }
                        else
                        {
                            // A name containing "okenot" anywhere, in any case, is not prefixed
                            // again.
                            if (!item.Name.ToLower().Contains("okenot"))
                            {
                                item.Name = "OKENOT " + item.Name;
                            }
                        }
                    }
                    else if (item.Type == eZElementType.zBlend)
                    {
                        bool toBeIgnore = false;
                        foreach (var cadTool in cadToolNames)
                        {
                            if (configuration.IgnoreBlendExportCadTool.Contains(cadTool))
                            {
                                toBeIgnore = true;
                                break;
                            }
                        }

                        // Same decision as for chamfers, using the blend export setting and the
                        // blend ignore string.
                        if (configuration.ExportBlend && (string.IsNullOrEmpty(configuration.IgnoreBlendExportCadTool)
                            || !toBeIgnore))
                        {
                            if (item.Name.ToLower().Contains("okenot"))
                            {
                                item.Name = item.Name.ToLower().Replace("okenot", string.Empty).Trim();
                            }
                        }
                        else
                        {
                            if (!item.Name.ToLower().Contains("okenot"))
                            {
                                item.Name = "OKENOT " + item.Name;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Climbs from the parent until an element carries a CalroniaProductId that parses as an
        /// integer. Returns 0 when the climb reaches an element that is not an assembly, part or
        /// sheet metal, and -1 only for a null element.
        /// </summary>
        internal static int GetParentProductId(IZElement izElement)
        {
            int parentProductId = -1;
            if (izElement != null)
            {
                // The search starts at the parent, so the element's own CalroniaProductId is never
                // read.
                IZElement currentParent = izElement.GetParent();
                while (parentProductId == -1)
                {
                    if (currentParent.Type == eZElementType.zDoc ||
                        currentParent.Type == eZElementType.zPart ||
                        currentParent.Type == eZElementType.zSheetMetal)
                    {
                        // A failed TryParse writes 0 into parentProductId, and the reset to -1
                        // below keeps the loop going; otherwise the loop would stop and return 0
                        // as if a product were found. Elements outside part documents give
                        // string.Empty from GetCustomParameter, so the climb passes over them.
                        if (int.TryParse(GetCustomParameter(currentParent, "CalroniaProductId"), out parentProductId))
                        {
                            return parentProductId;
                        }

                        // continue with upper level parent
                        parentProductId = -1;
                        currentParent = currentParent.GetParent();
                    }
                    else
                    {
                        return 0;
                    }
                }
            }

            return parentProductId;
        }

        /// <summary>
        /// Climbs from the parent through assemblies, parts and sheet metals and returns the Name
        /// of the first one with a non-empty ictb_ProductLabel, not the label itself. For a part
        /// inside assembly A1 that has a label, the result is A1's name, whatever the levels above
        /// hold. string.Empty comes back for a null element, or when the climb meets another
        /// element type first.
        /// </summary>
        internal static string GetParentProductLabel(IZElement izElement)
        {
            string calroniaLabel = string.Empty;
            string parentProductLabel = string.Empty;
            if (izElement != null)
            {
                IZElement currentParent = izElement.GetParent();
                while (string.IsNullOrEmpty(calroniaLabel))
                {
                    if (currentParent.Type == eZElementType.zDoc ||
                        currentParent.Type == eZElementType.zPart ||
                        currentParent.Type == eZElementType.zSheetMetal)
                    {
                        // The lower-casing only matters for the emptiness test; the label text is
                        // not returned.
                        calroniaLabel = GetCustomParameter(currentParent, "ictb_ProductLabel").ToLower();
                        if (!string.IsNullOrEmpty(calroniaLabel))
                        {
                            parentProductLabel = currentParent.Name;
                            return parentProductLabel;
                        }
                        else
                        {
                            // continue with upper level parent
                            calroniaLabel = string.Empty;
                            currentParent = currentParent.GetParent();
                        }
                    }
                    else
                    {
                        return string.Empty;
                    }
                }
            }

            return parentProductLabel;
        }

        /// <summary>
        /// Returns the sizes along the three axes as a new three-entry array. An assembly gives
        /// zeros; otherwise the sizes are the body bounding-box extents of the element, or of a
        /// feature's parent, each taken as entry 3, 4 or 5 minus entry 0, 1 or 2. When the
        /// element's first child is a feature, that child's Length, Width and Height, read as an
        /// IZSizeBox, replace the box extents.
        /// </summary>
        internal static double[] GetSizeBox(IZElement izElement)
        {
            // return array L,W,H
            double[] coord = new double[3];

            if (izElement.Type == eZElementType.zDoc)
            {
                return coord;
            }

            IZElement izVoletElement;

            if (izElement.Type == eZElementType.zFeature)
            {
                izVoletElement = izElement.GetParent();
            }
            else
            {
                izVoletElement = izElement;
            }

            ZBody zBody = ((IZPart)izVoletElement).GetBody(true);

            double[] boundingBox = (double[])zBody.GetBoundingBox();
            boundingBox = new double[6];
            boundingBox = (double[])zBody.GetBoundingBox();
            // For example, a box from (0, 0, 0) to (0.8, 0.4, 0.019) gives 0.8, 0.4 and 0.019;
            // UpdatePattern subtracts name values divided by 1000 from these sizes.
            coord[0] = boundingBox[3] - boundingBox[0];
            coord[1] = boundingBox[4] - boundingBox[1];
            if (coord[2] == 0)
            {
                coord[2] = boundingBox[5] - boundingBox[2];
            }

            // if box de creation
            IZElement tempChild = izElement.GetFirstChild();
            if (tempChild.Type == eZElementType.zFeature)
            {
                IZSizeBox sizeBox = (IZSizeBox)tempChild;

                coord[0] = sizeBox.Length;
                coord[1] = sizeBox.Width;
                coord[2] = sizeBox.Height;

                return coord;
            }

            return coord;
        }

        /// <summary>
        /// Recomputes a pattern's instance count and spacing from a code in its name and the size
        /// of the part it lies on. Names not starting with "_" are left alone. A malformed code, a
        /// non-part reference or an empty pattern shows an error and changes nothing. Any exception
        /// is shown in a message box.
        /// </summary>
        internal static void UpdatePattern(IZElement izElement, IZSceneDoc izSceneDoc)
        {
            try
            {
                if (izElement.Type != eZElementType.zPattern)
                {
                    return;
                }

                string axis = string.Empty;
                double tempHoleDiameter = 0;
                double marginEdgeToHole = 0;
                double patternDistance = 0;
                double patternDistanceMm = 0;
                int patternNumber = 0;

                string elementName = izElement.Name;
                // Text from the first "(" onwards is cut off, so "_L/32/100/32 (2)" is read as
                // "_L/32/100/32"; a "(" at index 0 is kept.
                if (elementName.IndexOf("(") > 0)
                {
                    elementName = elementName.Substring(0, elementName.IndexOf("(")).Trim();
                }

                // The code is "_", an axis of L, W or H, then three fields, each after a slash or
                // backslash: a margin with an optional minus, a spacing token, and an end value
                // with an optional minus. The token is a number not starting with 0, optionally
                // prefixed by "#" or "D" and optionally followed by one "M" or "C". Only the start
                // is anchored, so text after the last digits still matches.
                string codeInterreglesPattern = @"^_[LWH][\\\\/](-?)([0-9]{1,})[\\\\/]((?!0)[0-9]{1,}|(?!0)[0-9]{1,}[M]|(?!0)[0-9]{1,}[C]|[#D](?!0)[0-9]{1,}|[#D](?!0)[0-9]{1,}[M]|[#D](?!0)[0-9]{1,}[C])[\\\\/](-?)([0-9]{1,})";
                IZElement izReferenceElement = izElement.GetParent();

                // Check if code interregle is valid
                if (!elementName.Substring(0, 1).Equals("_"))
                {
                    return;
                }

                if (!Regex.IsMatch(elementName, codeInterreglesPattern) && elementName.Substring(0, 1).Equals("_"))
                {
                    MessageBox.Show(string.Format(CultureInfo.CurrentCulture, Resources.InvalidPatternText, elementName, izReferenceElement.Name), "Calronia Paraflex", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                // The reference is the pattern's parent. When that is an assembly, first children
                // are followed down until a non-assembly is reached, and that element must be a
                // part.
                if (izReferenceElement.Type == eZElementType.zDoc)
                {
                    while (izReferenceElement.Type == eZElementType.zDoc)
                    {
                        izReferenceElement = izReferenceElement.GetFirstChild();
                    }
                }

                // Check if validated element is a part element
                if (izReferenceElement.Type != eZElementType.zPart)
                {
                    MessageBox.Show(string.Format(CultureInfo.CurrentCulture, Resources.InvalidReferenceElement, izReferenceElement.Name, izElement.Name), "Calronia Paraflex", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                if (izElement.Type != eZElementType.zPattern)
                {
                    return;
                }

                IZPattern iZPattern = (IZPattern)izElement;

                eZPatternParamType zPatternNumberType = eZPatternParamType.zNumber;

                eZPatternParamType zPatternDistanceType = eZPatternParamType.zDistance;

                iZPattern.GetNumber(zPatternNumberType);

                iZPattern.GetDistance(zPatternDistanceType);

                // The regex guarantees the second character is L, W or H.
                axis = elementName.Substring(1, 1);

                // On recupere la marge entre le bord de la piece et position du premier trou
                int beginMarginPos = elementName.IndexOf("/") + 1;
                // IndexOf gives -1 when there is no "/", so a +1 result of 0 or less means the
                // backslash separator is tried instead; the same fallback is used for every field
                // bound below.
                if (beginMarginPos <= 0)
                {
                    beginMarginPos = elementName.IndexOf("\\") + 1;
                }

                int endMarginPos = elementName.IndexOf("/", beginMarginPos + 1);
                if (endMarginPos <= 0)
                {
                    endMarginPos = elementName.IndexOf("\\", beginMarginPos + 1);
                }

                // Example: in "_L/32/100/32" the first field runs from index 3 up to the "/" at
                // index 5, giving a margin of 32; the next field spans indexes 6 to 9, giving
                // "100".
                double.TryParse(elementName.Substring(beginMarginPos, endMarginPos - beginMarginPos), out marginEdgeToHole);

                // On recupere la distance entre percage ou leur quantite
                beginMarginPos = elementName.IndexOf("/", endMarginPos) + 1;
                if (beginMarginPos <= 0)
                {
                    beginMarginPos = elementName.IndexOf("\\", endMarginPos) + 1;
                }

                endMarginPos = elementName.IndexOf("/", beginMarginPos + 1);
                if (endMarginPos <= 0)
                {
                    endMarginPos = elementName.IndexOf("\\", beginMarginPos + 1);
                }

                var patternDistanceOrNumberMm = elementName.Substring(beginMarginPos, endMarginPos - beginMarginPos);
                bool mustBeCenter = false;
                // The suffix "C" is stripped first and "M" second; the regex allows only one of
                // them, so at most one flag is set.
                if (patternDistanceOrNumberMm.Substring(patternDistanceOrNumberMm.Length - 1, 1).Equals("C"))
                {
                    patternDistanceOrNumberMm = patternDistanceOrNumberMm.Substring(0, patternDistanceOrNumberMm.Length - 1);
                    mustBeCenter = true;
                }

                bool mustBeOnEdge = false;
                if (patternDistanceOrNumberMm.Substring(patternDistanceOrNumberMm.Length - 1, 1).Equals("M"))
                {
                    patternDistanceOrNumberMm = patternDistanceOrNumberMm.Substring(0, patternDistanceOrNumberMm.Length - 1);
                    mustBeOnEdge = true;
                }

                // if pattern are define by (#) certain amont of hole we ignore distance variable
                if (patternDistanceOrNumberMm.Substring(0, 1).Equals("#"))
                {
                    int.TryParse(patternDistanceOrNumberMm.Substring(1, patternDistanceOrNumberMm.Length - 1), out patternNumber);
                }

                // if pattern is define by (D) distance to repet in mm we set temdistance variable
                if (patternDistanceOrNumberMm.Substring(0, 1).Equals("D"))
                {
                    double.TryParse(patternDistanceOrNumberMm.Substring(1, patternDistanceOrNumberMm.Length - 1), out patternDistanceMm);
                }
                else
                {
                    // This branch also runs for a "#" token, where the parse fails and
                    // patternDistance stays 0. So "#n" selects the by-number case, "Dn" the
                    // fixed-spacing case, and a bare number the spread-spacing case.
                    double.TryParse(patternDistanceOrNumberMm, out patternDistance);
                }

                // On recupere la marge entre le bord de la piece et la fin du dernier trou
                beginMarginPos = endMarginPos + 1;
                endMarginPos = elementName.Length;
                // The end value is read into tempHoleDiameter; when trailing text follows the
                // digits it does not parse and stays 0.
                double.TryParse(elementName.Substring(beginMarginPos, endMarginPos - beginMarginPos), out tempHoleDiameter);

                // On recupere la dimension generate de la piece sur lequel le pattern s'applique
                double[] sizeValue = GetSizeBox(izReferenceElement);
                double materialDimention = 0;
                // Any axis other than L or W, which by the regex means H, uses the third size.
                if (axis.Equals("L"))
                {
                    materialDimention = sizeValue[0];
                }
                else if (axis.Equals("W"))
                {
                    materialDimention = sizeValue[1];
                }
                else
                {
                    materialDimention = sizeValue[2];
                }

                // Process du parcour du pattern pour recherche la derniere occurence à flex
                IZArray masterShapes = iZPattern.MasterShapesZArray;
                masterShapes.Count(out int countMaster);

                if (countMaster == 0)
                {
                    MessageBox.Show(string.Format(CultureInfo.CurrentCulture, Resources.UnknownError, "Empty pattern on: [" + izReferenceElement.Name + "/" + elementName + "]"), "Calronia Paraflex", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                // Only the last master shape is unsuppressed during the update; its hidden status,
                // read beforehand, is passed back to SetSuppressState afterwards.
                masterShapes.Get(countMaster - 1, out var tempMasterObj);
                IZElement master = tempMasterObj as IZElement;
                var suppresState = master.GetStateStatus(eZElementState.zHidden);
                master.SetSuppressState(false);

                // processed pattern cause problème that's why we test few scénario
                double tempPatternValue = materialDimention - (marginEdgeToHole / 1000) - (tempHoleDiameter / 1000);
                // With a bare spacing, the count is the number of whole spacings that fit, and the
                // spacing is then spread evenly over the length. For 0.736 and 100: floor(7.36) =
                // 7, spacing 0.736 / 7 ≈ 0.1051, and the count is set to 8. With "C" the count is
                // 9, the spacing 0.736 / 9 ≈ 0.0818, and the count set is 10. With "M" the spacing
                // stays 0.1051 and the count set is 7.
                if (patternNumber == 0 && patternDistanceMm == 0)
                {
                    // byinterval
                    var tempNumber = (int)Math.Floor(tempPatternValue / (patternDistance / 1000));
                    if (mustBeCenter)
                    {
                        tempNumber += 2;
                    }

                    if (tempNumber <= 0)
                    {
                        tempNumber = 1;
                    }

                    double tempDistance = tempPatternValue / tempNumber;

                    if (mustBeOnEdge)
                    {
                        tempNumber -= 1;
                    }

                    iZPattern.SetNumber(zPatternNumberType, tempNumber + 1);
                    iZPattern.SetDistance(zPatternDistanceType, tempDistance);
                }
                else if (patternNumber == 0 && patternDistanceMm > 0)
                {
                    // byinterval
                    var tempNumber = (int)Math.Floor(tempPatternValue / (patternDistanceMm / 1000));

                    if (tempNumber <= 0)
                    {
                        tempNumber = 1;
                    }

                    // With a fixed spacing, the spacing is the D value divided by 1000, and the
                    // count is the whole spacings that fit plus one. For "D100" and 0.736:
                    // floor(7.36) = 7, so 8 instances 0.1 apart, or 7 with "M". A "C" suffix
                    // changes nothing here except the suppression at the end.
                    double tempDistance = patternDistanceMm / 1000;

                    if (mustBeOnEdge)
                    {
                        tempNumber -= 1;
                    }

                    iZPattern.SetNumber(zPatternNumberType, tempNumber + 1);
                    iZPattern.SetDistance(zPatternDistanceType, tempDistance);
                }
                else
                {
                    // bynumber
                    if (mustBeCenter)
                    {
                        patternNumber += 2;
                    }

                    // By number, the count is taken as given and the spacing divides the length
                    // into count - 1 gaps. For "#5" and 0.736, the spacing is 0.184 with 5
                    // instances. "#5C" gives 7 instances at 0.736 / 6 ≈ 0.1227, and "#5M" gives 4
                    // instances at 0.184.
                    var tempDistance = tempPatternValue / (patternNumber - 1);
                    if (mustBeOnEdge)
                    {
                        patternNumber -= 1;
                    }

                    iZPattern.SetNumber(zPatternNumberType, patternNumber);
                    iZPattern.SetDistance(zPatternDistanceType, tempDistance);
                }

                izElement.SetDirtyFlag(eZDirtyFlag.zSelf);
                master.SetSuppressState(suppresState);
                // This runs last. With mustBeCenter, the master and each master's last copy are
                // suppressed, so the two extra positions added for "C" end up hidden; without it,
                // all copies are unsuppressed.
                SetSuppressFirstAndLast(iZPattern, izSceneDoc, mustBeCenter);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Deletes every file in the directory and in each direct subdirectory, then removes those
        /// subdirectories; a missing directory is left alone. A subdirectory with its own
        /// subdirectories cannot be removed by the non-recursive Delete. Like any other failure,
        /// this stops the clearing with a warning, and whatever was already deleted stays deleted.
        /// </summary>
        internal static void ClearExportDirectory(string outputDirectory)
        {
            try
            {
                if (Directory.Exists(outputDirectory))
                {
                    DirectoryInfo di = new DirectoryInfo(outputDirectory);

                    foreach (FileInfo file in di.GetFiles())
                    {
                        file.Delete();
                    }

                    foreach (DirectoryInfo subDirectory in di.GetDirectories())
                    {
                        foreach (FileInfo file in subDirectory.GetFiles())
                        {
                            file.Delete();
                        }

                        subDirectory.Delete();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format(Resources.CannotDeleteFile, ex.Message), "Clear Export Directory", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Sets the suppress state of each master and of that master's copies: every copy but the
        /// last is unsuppressed, and the last copy and the master take the value of suppressed. The
        /// scene is updated first, so the copy lists are read after the count and spacing set by
        /// UpdatePattern are applied.
        /// </summary>
        internal static void SetSuppressFirstAndLast(IZPattern izPattern, IZSceneDoc izSceneDoc, bool suppressed)
        {
            izSceneDoc.Update();
            IZArray sldMasterShapes = izPattern.MasterShapesZArray;
            object tempMaster;

            sldMasterShapes.Count(out int countMaster);

            for (int i = 0; i < countMaster; i++)
            {
                sldMasterShapes.Get(i, out tempMaster);
                var curMaster = tempMaster as IZElement;

                IZArray slavesZArray = (IZArray)izPattern.GetSlavesForGivenMasterZArray(curMaster);
                slavesZArray.Count(out int countSlave);
                for (int j = 0; j < countSlave; j++)
                {
                    slavesZArray.Get(j, out tempMaster);
                    var slavesElements = tempMaster as IZElement;

                    // Null entries are passed over but still count for the index test, so a null
                    // last entry means no copy gets the suppressed value.
                    if (slavesElements != null)
                    {
                        if (j == countSlave - 1)
                        {
                            slavesElements.SetSuppressState(suppressed);
                        }
                        else
                        {
                            slavesElements.SetSuppressState(false);
                        }
                    }
                }

                curMaster.SetSuppressState(suppressed);
            }
        }

        /// <summary>
        /// Updates every visible pattern in an assembly or part tree. Direct child patterns are
        /// collected while child assemblies and parts are recursed into, and the collected patterns
        /// are updated only after that loop. So patterns deeper down are updated before those of
        /// this level. Sheet metal and other types are not searched.
        /// </summary>
        internal static void CallRecursiveUpdatePatterns(IZElement izElement, IZSceneDoc izSceneDoc)
        {
            if (izElement == null)
            {
                return;
            }

            if (izElement.Type != eZElementType.zDoc && izElement.Type != eZElementType.zPart)
            {
                return;
            }

            List<IZElement> izPatternList = new List<IZElement>();

            if (izElement.GetChildrenCount() > 0)
            {
                int childCount = 0;
                object tempIzChild;
                IZElement izChild;

                IZArray izChildren = izElement.GetChildrenZArray();
                izChildren.Count(out childCount);

                for (int i = 0; i < childCount; i++)
                {
                    izChildren.Get(i, out tempIzChild);
                    izChild = tempIzChild as IZElement;

                    // A COMException while reading a child's type ends the scan of this level;
                    // patterns collected up to that point are still updated.
                    try
                    {
                        if (izChild.Type == eZElementType.zPattern)
                        {
                            izPatternList.Add(izChild);
                        }
                    }
                    catch (COMException)
                    {
                        // Used to cut evalution
                        break;
                    }

                    if (izChild.Type == eZElementType.zDoc || izChild.Type == eZElementType.zPart)
                    {
                        CallRecursiveUpdatePatterns(izChild, izSceneDoc);
                    }
                }

                for (int i = 0; i < izPatternList.Count; i++)
                {
                    if (!izPatternList[i].GetStateStatus(eZElementState.zHidden))
                    {
                        UpdatePattern(izPatternList[i], izSceneDoc);
                    }
                }
            }
        }

        /// <summary>
        /// Replaces each character of the listed set with replaceChar, which may be longer or
        /// empty; for example, "a-b.c" with "_" becomes "a_b_c". A null or empty fileName gives
        /// null.
        /// </summary>
        internal static string StripInvalidMprCharactersFileName(string fileName, string replaceChar)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                return null;
            }

            var strFileSource = "<>()[]{}-.+=!@#$%^~";
            var charsToBeStripped = strFileSource.ToCharArray();
            foreach (var c in charsToBeStripped)
            {
                fileName = fileName.Replace(c.ToString(), replaceChar);
            }

            return fileName;
        }

        /// <summary>
        /// Filters the whole scene from GetElementList, ignoring the selection, down to the
        /// elements IsCalroniaCncElement accepts, keeping GetElementList's depth-first order.
        /// Returns an empty list when none match.
        /// </summary>
        internal static List<IZElement> CreateGetCncSequneceNumberList(IZSceneDoc izSceneDoc, List<int> CalroniaProcessIdc)
        {
            List<IZElement> sheetMetals = new List<IZElement>();

            List<IZElement> allElements = GetElementList(izSceneDoc);
            for (int i = 0; i < allElements.Count; i++)
            {
                if (IsCalroniaCncElement(allElements[i], CalroniaProcessIdc))
                {
                    sheetMetals.Add(allElements[i]);
                }
            }

            return sheetMetals;
        }

        /// <summary>
        /// Returns the trimmed text after the first "|", or string.Empty when there is none.
        /// "Pocket | T12" gives "T12" and "Pocket|A|B" gives "A|B"; case is kept.
        /// </summary>
        internal static string GetCadToolFromElementName(string elementName)
        {
            var cadTool = string.Empty;
            if (elementName.ToLower().Contains("|"))
            {
                cadTool = elementName.Substring(elementName.IndexOf("|") + 1, elementName.Length - elementName.IndexOf("|") - 1).Trim();
            }

            return cadTool;
        }

        /// <summary>
        /// Splits on every "|" and returns each part after the first, upper-cased but not trimmed.
        /// "Pocket|t1|t2" gives "T1" and "T2", while "Pocket | t1" gives " T1" with its space,
        /// which then takes part in the substring test in SetOkeNOTForExport. Empty parts are kept.
        /// </summary>
        internal static List<string> GetCadToolsFromElementName(string elementName)
        {
            var cadTool = new List<string>();
            if (string.IsNullOrEmpty(elementName))
            {
                return cadTool;
            }

            var names = elementName.Split('|');
            for (int i = 1; i < names.Length; i++)
            {
                cadTool.Add(names[i].ToUpper());
            }

            return cadTool;
        }

        /// <summary>
        /// Extracts the upper-cased tool from an item of the form "[3] t12 - Drill". The start is
        /// two characters past the first "]", and the end is the first " -" after that, giving
        /// "T12". An item without " -" after the tool makes Substring throw.
        /// </summary>
        internal static string GetCadToolFromComboList(string cadToolListItem)
        {
            var startIndex = cadToolListItem.IndexOf("]") + 2;
            var lengthIndex = cadToolListItem.Substring(startIndex, cadToolListItem.Length - startIndex).IndexOf(" -");
            return cadToolListItem.Substring(startIndex, lengthIndex).ToUpper();
        }
    }
}
