using System.Drawing;
using System.Windows.Forms;

namespace App.Serialization
{
    /// <summary>
    /// Text cell of an <see cref="ImageTextColumn"/>: draws the column's thumbnail at the left of the cell and
    /// the text after it.
    /// </summary>
    public class ImageCell : DataGridViewTextBoxCell
    {
        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            Image image = (OwningColumn as ImageTextColumn)?.Thumbnail;
            if (image != null)
            {
                cellStyle.Padding = new Padding(image.Width + 2, cellStyle.Padding.Top, cellStyle.Padding.Right, cellStyle.Padding.Bottom);
            }
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
            if (image != null)
            {
                graphics.DrawImage(image, cellBounds.Left + 1, cellBounds.Top + (cellBounds.Height - image.Height) / 2, image.Width, image.Height);
            }
        }
    }
}
