namespace SagCalcOneInstalation
{
    /// <summary>The application that hosts the pages; ConductorSelect shuts it down on Close.</summary>
    public class App : System.Windows.Application
    {
    }
}
