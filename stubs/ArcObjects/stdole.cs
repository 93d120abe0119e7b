// Stand-in for the host API namespace stdole.

namespace stdole
{
    public interface IFontDisp { }
    public interface IPictureDisp { }
    public class StdFont { }
}
