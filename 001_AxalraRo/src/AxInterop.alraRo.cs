/*
 * Pairs an AxvbwProgressBar with a subtype of alraRo.__vbwProgressBar that stores it as its
 * parent.
 */
namespace AxalraRo {
    
    /// <summary>
    /// ClassInterfaceType.None stops COM interop from generating a class interface for this type.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxvbwProgressBarEventMulticaster : alraRo.__vbwProgressBar {
        private AxvbwProgressBar parent;
        public AxvbwProgressBarEventMulticaster(AxvbwProgressBar parent) {
            this.parent = parent;
        }
    }
}
