/*
 * Provides helpers shared by the optimizer: a waste test for leftover pieces, file-name
 * sanitizing, and deletion of result files under the Documents\CalroniaOptimize folder. The second
 * CleanOutputFolder overload relies on the sanitizer to turn a material name into a search pattern
 * whose wildcard survives.
 */
using System;
using System.IO;

namespace Calronia.Optimize.Utilities
{
    public static class OptimizeUtilities
    {
        /// <summary>
        /// A piece is usable if it meets both minimums in either orientation and its area reaches
        /// minimumSurface × 1,000,000. For example, 400 × 900 with minimums 600 and 300 fails the
        /// first test but passes the rotated one, and with minimumSurface 0.3 its area of 360000 is
        /// at least 300000, so it is not waste.
        /// </summary>
        internal static bool IsWaste(decimal length, decimal width, decimal minimumLength, decimal minimumWidth, decimal minimumSurface)
        {
            if (length >= minimumLength && width >= minimumWidth && length * width >= minimumSurface * 1000 * 1000)
            {
                return false;
            }
            else if (width >= minimumLength && length >= minimumWidth && length * width >= minimumSurface * 1000 * 1000)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        internal static string ReplaceInvalidCharactersFileName(string fileName, string replaceChar, bool allowWildcard)
        {
            // Null or empty input returns null, not an empty string.
            if (string.IsNullOrEmpty(fileName))
                return null;

            foreach (char invalidChar in Path.GetInvalidFileNameChars())
            {
                // Every character the platform reports as invalid is replaced, except '*' when
                // allowWildcard is set, so the result can still act as a search pattern.
                if ((invalidChar.ToString() == "*" & allowWildcard) == false)
                    fileName = fileName.Replace(invalidChar.ToString(), replaceChar);
            }

            return fileName;
        }

        /// <summary>
        /// Creates Documents\CalroniaOptimize\subFolder if it is missing, then deletes every file
        /// in it. Subfolders are left alone.
        /// </summary>
        public static void CleanOutputFolder(string subFolder)
        {
            // The path is joined with backslashes under the user's Personal folder and is created
            // first, so GetFiles never meets a missing directory.
            string optimizeFolder = string.Format(@"{0}\CalroniaOptimize\{1}", Environment.GetFolderPath(Environment.SpecialFolder.Personal),subFolder);

            if (!Directory.Exists(optimizeFolder))
                Directory.CreateDirectory(optimizeFolder);

            string[] _resultExportedMetaPath = Directory.GetFiles(optimizeFolder);

            foreach (string file in _resultExportedMetaPath)
            {
                File.Delete(file);
            }
        }

        public static void CleanOutputFolder(string subFolder, string rawMaterial)
        {
            // For example, "Oak/Beech" becomes the pattern "Oak_Beech*". A null or empty material
            // formats as just "*", which matches and deletes every file in the folder.
            string fileName = string.Format("{0}*", ReplaceInvalidCharactersFileName(rawMaterial, "_", true));

            string optimizeFolder = string.Format(@"{0}\CalroniaOptimize\{1}", Environment.GetFolderPath(Environment.SpecialFolder.Personal), subFolder);

            if (!Directory.Exists(optimizeFolder))
                Directory.CreateDirectory(optimizeFolder);

            // Only the top level is searched, so files in subfolders are kept.
            string[] _resultExportedMetaPath = Directory.GetFiles(optimizeFolder, fileName);

            foreach (string file in _resultExportedMetaPath)
            {
                File.Delete(file);
            }
        }

    }
}
