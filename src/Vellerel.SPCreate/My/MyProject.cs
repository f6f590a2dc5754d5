namespace Vellerel.SPCreate.My {

    // The application object that MySettings hooks to save its settings on shutdown.
    internal static class MyProject {

        private static readonly global::Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase application =
            new global::Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase();

        internal static global::Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase Application {
            get {
                return application;
            }
        }
    }
}
