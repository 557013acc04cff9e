/*
 * A text column whose cells use ImageCell and which carries a thumbnail image.
 */
using System.Windows.Forms;
using System.Drawing;
namespace  App.Serialization
{
    public class ImageTextColumn : DataGridViewTextBoxColumn
    {
        internal Image thumbnailImage;
        public ImageTextColumn()
            : base()
        {
            this.CellTemplate = new ImageCell();
        }
        public override object Clone()
        {
            // base.Clone does not copy thumbnailImage, so it is copied here. The clone shares the
            // same Image object.
            ImageTextColumn ado = (ImageTextColumn)base.Clone();
            ado.thumbnailImage = thumbnailImage;
            return ado;
        }
        public Image Thumbnail 
{
            get { return thumbnailImage; }
            set { thumbnailImage = value; }
        }
    }
}
