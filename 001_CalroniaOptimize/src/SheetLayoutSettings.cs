/*
 * Holds the pens, fill colours, fonts, text brushes and offsets used to draw sheet layouts, with
 * defaults set in the constructor. CreateResult passes an instance to each GraphicUtility call and
 * reads its colours directly for the sheet background, placed parts, waste and remnants. Pens and
 * fonts are created new for each instance; the text brushes are shared system brushes.
 */
namespace Calronia.Optimize
{
    using System.Drawing;
    using System.Runtime.CompilerServices;

    public class SheetLayoutSettings
    {
        private System.Drawing.Pen m_PenSheetBorder;
        private System.Drawing.Pen m_PenCuttingLine;
        private System.Drawing.Pen m_PenHatchLine;
        private System.Drawing.Color m_ColorSheet;
        private System.Drawing.Color m_ColorWaste;
        private System.Drawing.Color m_ColorRest;
        private System.Drawing.Color m_ColorOptimizedPart;
        /// <summary>
        /// Both offsets are set only in the constructor, since their properties have no setters.
        /// </summary>
        private int m_OffsetBitmap;
        private int m_OffsetSheetText;
        // Fonts
        private System.Drawing.Font m_FontSheet;
        private System.Drawing.Font m_FontPartSize;
        private System.Drawing.Font m_FontPartName;

        // Colors
        private System.Drawing.Brush m_ColorFontSheet;
        private System.Drawing.Brush m_ColorFontPartSize;
        private System.Drawing.Brush m_ColorFontPartName;

        //Constructors
        public SheetLayoutSettings()
        {
            m_PenSheetBorder = new Pen(Color.Black, 3);
            m_PenCuttingLine = new Pen(Color.Black, 1);
            m_PenHatchLine = new Pen(Color.Black, 2);

            // CreateResult chooses ColorWaste or ColorRest for each offcut, based on the remnant
            // minimums.
            m_ColorSheet = Color.White;
            m_ColorOptimizedPart = Color.BurlyWood;
            m_ColorWaste = Color.LightSlateGray;
            m_ColorRest = Color.PowderBlue;

            // A text offset of -10 is the negative of the bitmap offset of 10.
            m_OffsetBitmap = 10;
            m_OffsetSheetText = -10;

            // All three fonts are Calibri at 24 points; sheet and size text are bold, and part
            // names are regular.
            m_FontSheet = new System.Drawing.Font("Calibri", 24, FontStyle.Bold);
            m_FontPartSize = new System.Drawing.Font("Calibri", 24, FontStyle.Bold);
            m_FontPartName = new System.Drawing.Font("Calibri", 24, FontStyle.Regular);

            // Brushes.Black is a shared system brush, so all three properties return the same
            // object, and it should not be disposed.
            m_ColorFontSheet = Brushes.Black;
            m_ColorFontPartSize = Brushes.Black;
            m_ColorFontPartName = Brushes.Black;

        }

        // Properties

        public Color ColorSheet
        {
            get { return m_ColorSheet; }
            set { m_ColorSheet = value; }
        }

        public Color ColorWaste
        {
            get { return m_ColorWaste; }
            set { m_ColorWaste = value; }
        }

        public Color ColorRest
        {
            get { return m_ColorRest; }
            set { m_ColorRest = value; }
        }

        public Color ColorOptimizedPart
        {
            get { return m_ColorOptimizedPart; }
            set { m_ColorOptimizedPart = value; }
        }

        /// <summary>
        /// Setting a pen replaces the reference; the pen passed in is used as it is.
        /// </summary>
        public System.Drawing.Pen PenSheetBorder
        {
            get { return m_PenSheetBorder; }
            set { m_PenSheetBorder = value; }
        }

        public System.Drawing.Pen PenCuttingLine
        {
            get { return m_PenCuttingLine; }
            set { m_PenCuttingLine = value; }
        }

        public System.Drawing.Pen PenHatchLine
        {
            get { return m_PenHatchLine; }
            set { m_PenHatchLine = value; }
        }

        public int OffsetBitmap
        {
            get { return m_OffsetBitmap; }
        }

        public int OffsetSheetText
        {
            get { return m_OffsetSheetText; }
        }

        public System.Drawing.Font FontSheet
        {
            get { return m_FontSheet; }
            set { m_FontSheet = value; }
        }

        public System.Drawing.Font FontPartSize
        {
            get { return m_FontPartSize; }
            set { m_FontPartSize = value; }
        }

        public System.Drawing.Font FontPartName
        {
            get { return m_FontPartName; }
            set { m_FontPartName = value; }
        }

        /// <summary>
        /// The text brushes have no setters, so text stays black unless the constructor is changed.
        /// </summary>
        public System.Drawing.Brush ColorFontSheet
        {
            get { return m_ColorFontSheet; }
        }

        public System.Drawing.Brush ColorFontPartSize
        {
            get { return m_ColorFontPartSize; }
        }

        public System.Drawing.Brush ColorFontPartName
        {
            get { return m_ColorFontPartName; }
        }


    }
}
