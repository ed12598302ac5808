// Stand-in for Windows' OLE interfaces IOleObject and IOleClientSite (oleidl.h), with the members the program's forms implement and call.
using System.Runtime.InteropServices;

[ComImport, Guid("00000118-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
public interface IOleClientSite
{
    void SaveObject();
    void GetMoniker(int dwAssign, int dwWhichMoniker, [MarshalAs(UnmanagedType.Interface)] out object ppmk);
    void GetContainer([MarshalAs(UnmanagedType.Interface)] out object ppContainer);
    void ShowObject();
    void OnShowWindow(bool fShow);
    void RequestNewObjectLayout();
}

// SetClientSite is the first method of Windows' IOleObject; the program calls nothing else.
[ComImport, Guid("00000112-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
public interface IOleObject
{
    void SetClientSite(IOleClientSite pClientSite);
}
