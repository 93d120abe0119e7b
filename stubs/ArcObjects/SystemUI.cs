// Stands in for the host's UI contracts (ESRI.ArcGIS.SystemUI): commands, tools, tool controls, bar and menu definitions.
using System;

namespace ESRI.ArcGIS.SystemUI
{
    public interface ICommand
    {
        int Bitmap { get; }
        string Caption { get; }
        string Category { get; }
        bool Checked { get; }
        bool Enabled { get; }
        int HelpContextID { get; }
        string HelpFile { get; }
        string Message { get; }
        string Name { get; }
        string Tooltip { get; }
        void OnClick();
        void OnCreate(object hook);
    }

    public interface ITool
    {
        int Cursor { get; }
        bool Deactivate();
        bool OnContextMenu(int x, int y);
        void OnDblClick();
        void OnKeyDown(int keyCode, int Shift);
        void OnKeyUp(int keyCode, int Shift);
        void OnMouseDown(int Button, int Shift, int x, int y);
        void OnMouseMove(int Button, int Shift, int x, int y);
        void OnMouseUp(int Button, int Shift, int x, int y);
        void Refresh(int hDC);
    }

    public enum esriCmdBarType { esriCmdBarTypeToolbar = 0, esriCmdBarTypeMenu = 1, esriCmdBarTypeShortcutMenu = 2 }

    public interface ICompletionNotify
    {
        void SetComplete();
    }

    public interface IToolControl
    {
        int hWnd { get; }
        bool OnDrop(esriCmdBarType barType);
        void OnFocus(ICompletionNotify complete);
    }

    /// <summary>
    /// The library's IItemDef also has a SubType property, which this stub lacks, so a bar or menu
    /// definition here cannot set an item's subtype.
    /// </summary>
    public interface IItemDef
    {
        bool Group { get; set; }
        string ID { get; set; }
    }

    public interface IMenuDef
    {
        string Caption { get; }
        int ItemCount { get; }
        string Name { get; }
        void GetItemInfo(int pos, IItemDef itemDef);
    }

    public interface IToolBarDef
    {
        string Caption { get; }
        int ItemCount { get; }
        string Name { get; }
        void GetItemInfo(int pos, IItemDef itemDef);
    }

    public interface IArcGISSingleSignon
    {
        bool GetToken(int hParentWnd, ref string serverUrl, ref string tokenServiceUrl, int expiration, ref string userName);
    }

    // The host keeps no single sign-on session, so no token is handed out here; the caller then signs in its own way.
    public class ArcGISSingleSignonClass : IArcGISSingleSignon
    {
        public bool GetToken(int hParentWnd, ref string serverUrl, ref string tokenServiceUrl, int expiration, ref string userName) { return false; }
    }
}
