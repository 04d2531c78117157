/*
 * Draws the cutting-plan bitmap for one sheet with System.Drawing. Positions arrive as ints, and
 * each is divided by scale and by 100 using integer division, then shifted right by half of
 * OffsetBitmap. Vertical positions are also pushed down by FontSheet.Height plus OffsetSheetText,
 * which leaves a top band where CreateSheetText writes the heading. CreateSheetLayout sizes the
 * bitmap with these same offsets, so the methods that take a Graphics line up only when it draws
 * onto such a bitmap. The part and line methods read their int arrays as x1, x2, y1, y2.
 */
using System;
using System.Drawing;
using Calronia.Optimize;
using System.Diagnostics;
using System.Drawing.Imaging;

namespace Calronia.Optimize.Utilities
{
    internal class GraphicUtility
    {
        /// <summary>
        /// Used to scale the layout
        /// e.g. 1600mm x 3500mm
        /// scale 2 => 800x1750
        /// </summary>
        private const int scale = 2;


        /// <summary>
        /// Horizontal object (line/text) cutting line offset
        /// </summary>
        /// <param name="xBottom">mm</param>
        /// <param name="xTop">mm</param>
        /// <param name="bladeWith">Cutter blade width</param>
        /// <param name="penCuttingLineWidth">Line width</param>
        /// <returns>Cutting line offset in mm</returns>
        static float HorizontalCompensation(float xBottom, float xTop, float bladeWith, float penCuttingLineWidth)
        {
            // Returns zero when the line has no extent along this axis. Otherwise it returns half
            // the blade width, divided by 100 and by scale, plus the pen width, all in float; for
            // example, blade 400 and pen 1 give 400 / 100 / 2 / 2 + 1 = 2.
            return (xBottom - xTop == 0) ? 0 : (((bladeWith / 100) / 2) / scale + penCuttingLineWidth) ;
        }

        /// <summary>
        /// Vertical object (line/text) cutting line offset
        /// </summary>
        /// <param name="yBottom">mm</param>
        /// <param name="yTop">mm</param>
        /// <param name="bladeWith">Cutter blade width</param>
        /// <param name="penCuttingLineWidth">Line width</param>
        /// <returns>Cutting line offset in mm</returns>
        static float VerticalCompensation(float yBottom, float yTop, float bladeWith, float penCuttingLineWidth)
        {
            // Applies the same rule as HorizontalCompensation to the y extent.
            return (yBottom - yTop == 0) ? 0 : (((bladeWith / 100) / 2) / scale + penCuttingLineWidth);
        }

        internal static Bitmap CreateSheetLayout(int repositorySheetLength, int repositorySheetWidth, SheetLayoutSettings sheetLayoutSettings)
        {
            Bitmap sheetLayoutBitmap = null;
            int repositorySheetSizeX = 0;
            int repositorySheetSizeY = 0;

            // Divides as integers before the conversion to decimal: 250000 / 100 / 2 = 1250
            // pixels, and 250199 also gives 1250, because remainders are dropped.
            repositorySheetSizeX = Decimal.ToInt32(repositorySheetLength / 100 / scale);
            repositorySheetSizeY = Decimal.ToInt32(repositorySheetWidth / 100 / scale);
            // The cast binds before the halving, so a pen width of 3.5 becomes 3 / 2 = 1 extra
            // pixel.
            repositorySheetSizeX += sheetLayoutSettings.OffsetBitmap + (int)sheetLayoutSettings.PenSheetBorder.Width / 2;
            // The height also reserves the heading band: OffsetSheetText, the whole border pen
            // width and the sheet font height. This matches the downward shift the drawing methods
            // apply.
            repositorySheetSizeY += sheetLayoutSettings.OffsetBitmap + sheetLayoutSettings.OffsetSheetText + (int)sheetLayoutSettings.PenSheetBorder.Width + sheetLayoutSettings.FontSheet.Height;

            // Any exception, for example from a zero or negative size, is only written to debug
            // output. In that case null is returned, so callers must check for null.
            try
            {
                            
                sheetLayoutBitmap = new Bitmap(repositorySheetSizeX, repositorySheetSizeY);
                sheetLayoutBitmap.SetResolution(72, 72);
            }
            catch (NullReferenceException ex)
            {
                Debug.Print(ex.Message);
            }
            catch (Exception ex)
            {
                Debug.Print(ex.Message);
            }

            return sheetLayoutBitmap;
        }

        internal static void CreateSheetBorder(Graphics sheetLayoutGraphics, int repositorySheetLength, int repositorySheetWidth, SheetLayoutSettings sheetLayoutSettings, OptimizeSettings optimizeSettings)
        {
            float xImageSheet = 0;
            float yImageSheet = 0;
            float sheetLengthX = 0;
            float sheetLengthY = 0;
            
            // The border starts half the bitmap offset in and is pulled up and left by the scaled
            // blade width. The next line does the same for the y start, which also sits below the
            // heading band.
            xImageSheet = sheetLayoutSettings.OffsetBitmap / 2  - ((optimizeSettings.BladeWidthCutting / 100) / scale);
            yImageSheet = sheetLayoutSettings.OffsetBitmap / 2 + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText - ((optimizeSettings.BladeWidthCutting / 100) / scale);

            // The size is the scaled sheet extent plus the scaled blade width plus one pixel; for
            // example, 250000 / 2 / 100 = 1250, plus 2 for a 400 blade, plus 1, gives 1253.
            sheetLengthX = (repositorySheetLength / scale) / 100 + ((optimizeSettings.BladeWidthCutting / 100) / scale) + 1;
            sheetLengthY = (repositorySheetWidth / scale) / 100 + ((optimizeSettings.BladeWidthCutting / 100) / scale) + 1;

            sheetLayoutGraphics.DrawRectangle(sheetLayoutSettings.PenSheetBorder, xImageSheet, yImageSheet, sheetLengthX, sheetLengthY);
        }

        internal static void CreateWasteHatch(Graphics sheetLayoutGraphics, int[] wastePosition, SheetLayoutSettings sheetLayoutSettings)
        {
            float wasteX1 = 0;
            float wasteX2 = 0;
            float wasteY1 = 0;
            float wasteY2 = 0;
            float diffRelateToScaleX = 0;
            float diffRelateToScaleY = 0;

            // Waste coordinates use the same scaling and offsets as the other drawing methods.
            wasteX1 = (wastePosition[0] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2;
            wasteX2 = (wastePosition[2] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2 + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText;

            wasteY1 = (wastePosition[1] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2;
            wasteY2 = (wastePosition[3] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2 + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText;

            diffRelateToScaleX = (wastePosition[1] - wastePosition[0]) / scale / 100;
            diffRelateToScaleY = (wastePosition[3] - wastePosition[2]) / scale / 100;
        }

        internal static void CreatePartBackGround(Graphics sheetLayoutGraphics, int[] partPosition, SheetLayoutSettings sheetLayoutSettings, OptimizeSettings OptimizeSettings, Color backgroundColor)
        {
            float partPosX1 = 0;
            float partPosY1 = 0;
            float diffRelateToScaleX = 0;
            float diffRelateToScaleY = 0;

            // The left edge moves left by the cutting-line pen width. The top edge on the next
            // line moves up by half the blade width divided by 100, and unlike the other blade
            // terms that amount is not divided by scale.
            partPosX1 = (partPosition[0] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2  - sheetLayoutSettings.PenCuttingLine.Width;
            partPosY1 = (partPosition[2] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2 + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText - ((OptimizeSettings.BladeWidthCutting / 2) / 100);

            // The width is the part extent scaled as an integer plus the scaled blade width; for
            // example, x from 10000 to 70000 gives 60000 / 2 / 100 = 300, plus 400 / 100 / 2 = 2,
            // so 302.
            diffRelateToScaleX = (partPosition[1] - partPosition[0]) / scale / 100 + ((OptimizeSettings.BladeWidthCutting / 100) / scale);
            diffRelateToScaleY = (partPosition[3] - partPosition[2]) / scale / 100 + ((OptimizeSettings.BladeWidthCutting / 100 )/ scale);

            // A new SolidBrush of the given color fills the rectangle on every call.
            sheetLayoutGraphics.FillRectangle(new SolidBrush(backgroundColor), partPosX1, partPosY1, diffRelateToScaleX, diffRelateToScaleY);
        }

        internal static void CreateCuttingLine(Graphics sheetLayoutGraphics, int[] cuttingLine, SheetLayoutSettings sheetLayoutSettings, OptimizeSettings optimizeSettings)
        {
            float cuttingLineX1 = 0;
            float cuttingLineX2 = 0;
            float cuttingLineY1 = 0;
            float cuttingLineY2 = 0;
            float correctionX = 0;
            float correctionY = 0;

            // Each end point is scaled and offset exactly like the part corners in CreatePartText,
            // so cut lines meet the part rectangles.
            cuttingLineX1 = (cuttingLine[0] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2;
            cuttingLineX2 = (cuttingLine[1] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2;
            cuttingLineY1 = (cuttingLine[2] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2  + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText;
            cuttingLineY2 = (cuttingLine[3] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2  + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText;

            correctionX = HorizontalCompensation(cuttingLineX2, cuttingLineX1, optimizeSettings.BladeWidthCutting, sheetLayoutSettings.PenCuttingLine.Width);
            correctionY = HorizontalCompensation(cuttingLineY2, cuttingLineY1, optimizeSettings.BladeWidthCutting, sheetLayoutSettings.PenCuttingLine.Width);

            // A horizontal cut has equal y values and a vertical cut equal x values. The stroke
            // width comes from PenCuttingLine.
            sheetLayoutGraphics.DrawLine(sheetLayoutSettings.PenCuttingLine, cuttingLineX1 ,cuttingLineY1,           
                                                                 cuttingLineX2, cuttingLineY2);
        }

        internal static void CreateSheetText(Graphics sheetLayoutGraphics, string sheetText, SheetLayoutSettings sheetLayoutSettings)
        {
            SizeF fontSheetSize;
            float xTextOffset = 0;
            float yTextOffset = 0;

            fontSheetSize = sheetLayoutGraphics.MeasureString(sheetText, sheetLayoutSettings.FontSheet);

            // The heading is drawn at y = 0 inside the top band that the other methods leave free
            // by shifting their y positions down.
            xTextOffset = sheetLayoutSettings.OffsetBitmap / 2;
            yTextOffset = 0;

            sheetLayoutGraphics.DrawString(sheetText, sheetLayoutSettings.FontSheet, sheetLayoutSettings.ColorFontSheet, xTextOffset, yTextOffset);
        }

        /// <summary>
        /// partText[0] is the name line and the optional partText[1] is a second, smaller line. At
        /// least one element is required, because partText[0] is measured unconditionally.
        /// </summary>
        internal static void CreatePartText(Graphics sheetLayoutGraphics, string[] partText, int[] partPosition, SheetLayoutSettings sheetLayoutSettings)
        {
            SizeF fontPartNameSize;
            SizeF fontPartSizeSize;
            StringFormat format = new StringFormat();
            // Only the rotated branch passes this format; horizontal text is drawn without it.
            format.FormatFlags = StringFormatFlags.DirectionVertical;
            // direction and flow are set inside the loop and never reset, so once true they stay
            // true for all later entries.
            bool direction = false;
            bool flow = false;
            float xText;
            float yText;

            float partPosX1 = (partPosition[0] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2;
            float partPosX2 = (partPosition[1] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2;
            float partPosY1 = (partPosition[2] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2 + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText;
            float partPosY2 = (partPosition[3] / scale) / 100 + sheetLayoutSettings.OffsetBitmap / 2 + sheetLayoutSettings.FontSheet.Height + sheetLayoutSettings.OffsetSheetText;

            // These integer-scaled extents decide the text orientation and serve as the limits for
            // every fit test below.
            float diffRelateToScaleX = (partPosition[1] - partPosition[0]) / scale / 100;
            float diffRelateToScaleY = (partPosition[3] - partPosition[2]) / scale / 100;
            
            //Calculate the font-size-measure
            fontPartNameSize = sheetLayoutGraphics.MeasureString(partText[0], sheetLayoutSettings.FontPartName);

            if (partText.Length > 1)
            {
                fontPartSizeSize = sheetLayoutGraphics.MeasureString(partText[1], sheetLayoutSettings.FontPartSize);
            }
            else
            {
                // With a single entry the second line is measured from an empty string, and it is
                // never drawn because the loop stops after index 0.
                fontPartSizeSize = sheetLayoutGraphics.MeasureString("", sheetLayoutSettings.FontPartSize);
            }

            //center of rectangle 
            float xTextOffset = (partPosX2 + partPosX1 ) / 2;
            float yTextOffset = (partPosY2 + partPosY1) / 2;

            for (int i = 0; i < partText.Length; i++)
           {
               if (i == 0)
               {
                   // A part taller than wide gets vertical text. Because the text is rotated, its
                   // measured height is laid along x and its width along y when centering.
                   if (diffRelateToScaleY > diffRelateToScaleX)
                   {
                       direction = true;
                       xText = xTextOffset - fontPartNameSize.Height / 2;
                       yText = yTextOffset - fontPartNameSize.Width / 2 ;
                   }
                   else
                   {
                       // This centers the measured box on the rectangle; for example, center (310,
                       // 200) and a 120 × 15 name give (250, 192.5).
                       xText = xTextOffset - fontPartNameSize.Width / 2;
                       yText = yTextOffset - fontPartNameSize.Height / 2 ;
                   }
               }
               else
               {
                   flow = true;
                   if (diffRelateToScaleY > diffRelateToScaleX)
                   {
                       direction = true;
                       // The rotated second line sits one and a half line heights left of center,
                       // beside the name.
                       xText = xTextOffset - (float)(fontPartSizeSize.Height * 1.5);
                       yText = yTextOffset - fontPartSizeSize.Width / 2;
                   }
                   else
                   {
                       xText = xTextOffset - fontPartSizeSize.Width / 2;
                       // The horizontal second line starts half a line below center, under the
                       // name.
                       yText = yTextOffset + fontPartSizeSize.Height / 2;
                   }
               }

               if (direction)
               {
                   if (flow)
                   {
                       // The second line is drawn only if both lines, with 50 percent spacing, fit
                       // across the part and the second line fits along it. Otherwise it is
                       // skipped with no fallback.
                       if ((fontPartSizeSize.Height + fontPartNameSize.Height) * 1.5 < diffRelateToScaleX && fontPartSizeSize.Width < diffRelateToScaleY)
                           sheetLayoutGraphics.DrawString(partText[1], sheetLayoutSettings.FontPartSize, sheetLayoutSettings.ColorFontPartSize, xText, yText, format);
                   }
                   else
                   {
                       // The name may exceed the part by up to scale * 4 = 8 pixels on either axis
                       // and still be drawn.
                       if (fontPartNameSize.Height < diffRelateToScaleX + (scale * 4))
                       {
                           if (fontPartNameSize.Width < diffRelateToScaleY + (scale * 4))
                           {
                               sheetLayoutGraphics.DrawString(partText[0], sheetLayoutSettings.FontPartName, sheetLayoutSettings.ColorFontPartName, xText, yText, format);
                           }
                           else
                           {
                               // If the full name is too long, this falls back to its first
                               // space-separated word and draws it only if that word fits.
                               // Otherwise nothing is drawn for the name.
                               string[] split = partText[0].Split(' ');

                               SizeF rotateMeasureString = sheetLayoutGraphics.MeasureString(split[0], sheetLayoutSettings.FontPartName);
                               if (rotateMeasureString.Width < diffRelateToScaleY + (scale * 4))
                                   sheetLayoutGraphics.DrawString(split[0], sheetLayoutSettings.FontPartName, sheetLayoutSettings.ColorFontPartName, xTextOffset - (rotateMeasureString.Height / 2), yTextOffset - (rotateMeasureString.Width / 2), format);
                           }
                       }
                   }
               }
               else
               {
                   if (flow)
                   {
                       if ((fontPartSizeSize.Height + fontPartNameSize.Height) * 1.5 < diffRelateToScaleY && fontPartSizeSize.Width < diffRelateToScaleX)
                           sheetLayoutGraphics.DrawString(partText[1], sheetLayoutSettings.FontPartSize, sheetLayoutSettings.ColorFontPartSize, xText, yText);
                   }
                   else
                   {
                       if (fontPartNameSize.Height < diffRelateToScaleY + (scale * 4))
                       {
                           if (fontPartNameSize.Width < diffRelateToScaleX + (scale * 4))
                           {
                               sheetLayoutGraphics.DrawString(partText[0], sheetLayoutSettings.FontPartName, sheetLayoutSettings.ColorFontPartName, xText, yText);
                           }
                           else
                           {
                               // The horizontal fallback works like the rotated one: the first
                               // word is centered only when its width fits with the 8-pixel
                               // allowance.
                               string[] split = partText[0].Split(' ');
                               SizeF fontMeasureString = sheetLayoutGraphics.MeasureString(split[0], sheetLayoutSettings.FontPartName);
                               if (fontMeasureString.Width < diffRelateToScaleX + (scale * 4))
                                   sheetLayoutGraphics.DrawString(split[0], sheetLayoutSettings.FontPartName, sheetLayoutSettings.ColorFontPartName, xTextOffset - (fontMeasureString.Width / 2), yTextOffset - (fontMeasureString.Height / 2));
                           }
                       }
                   }
               }
           }
        }
    }
}
