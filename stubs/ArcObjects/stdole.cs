// Stand-in for the OLE automation types (stdole) the parts use: fonts and pictures.
using System.Drawing;

namespace stdole
{
    public interface IFontDisp
    {
        string Name { get; set; }
        decimal Size { get; set; }
        bool Bold { get; set; }
    }

    public class StdFont : IFontDisp
    {
        public string Name { get; set; } = "Arial";
        public decimal Size { get; set; } = 8;
        public bool Bold { get; set; }
    }

    public interface IPictureDisp { Image Image { get; } }

    public class StdPicture : IPictureDisp
    {
        public StdPicture(Image image) { Image = image; }

        public Image Image { get; }
    }
}
