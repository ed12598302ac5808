// Stand-in for Interop.alraRo.dll, the type library of the VB6 vbwProgressBar ActiveX control (no COM here).
namespace alraRo
{
    public interface _vbwProgressBar
    {
        float Value { get; set; }
        float TotalValue { get; set; }
        bool CalculatePercentage { get; set; }
        bool ShowStatus { get; set; }
        string Text { get; set; }
        string TextAfterProgress { get; set; }
        stdole.StdFont Font { get; set; }
        uint ProgressColor { get; set; }
        bool Border3D { get; set; }
        bool BorderLine { get; set; }
        bool Backwards { get; set; }
        bool Horizontal { get; set; }
    }

    public interface __vbwProgressBar
    {
    }
}
