/*
 * Displays creep calculation results for one installation case in a WPF page. The page binds
 * itself to the helper's original calculation parameters. It then points twelve data grids at the
 * two outputs of each of six creep periods, from 30 down to 5 years. The helper comes from the
 * constructor or setSagCalcHelper and is read only when Page_Loaded runs.
 */
using System.Windows;
using System.Windows.Controls;

namespace SagCalcOneInstalation
{
    /// <summary>
    /// Interaction logic for CreepAnalysisPage.xaml
    /// </summary>
    public partial class CreepAnalysisPage : Page
    {
        /// <summary>
        /// Source of CalcParamsOrig. Page_Loaded dereferences it without a null check, so a null
        /// helper, or a null anywhere in the property chain, throws there.
        /// </summary>
        SagCalcHelper myPageHelper;
        public CreepAnalysisPage(SagCalcHelper inHelper)
        {
            InitializeComponent();
            myPageHelper = inHelper;
        }

        /// <summary>
        /// Replaces only the reference. Grids already bound keep pointing at the previous helper's
        /// objects until Page_Loaded runs again.
        /// </summary>
        public void setSagCalcHelper(SagCalcHelper inHelper)
        {
            myPageHelper = inHelper;
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            this.DataContext = myPageHelper.CalcParamsOrig;

            // A grid's own DataContext overrides the one it would inherit from the page, so each
            // grid binds directly to its output object. In each pair, the AfterIce grid gets the
            // after-extreme-load output.
            creep30YearCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcOutput;
            creep30YearCalcOutputDataGridAfterIce.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcOutputAfterExtrmLoad;

            creep25YearCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcOutput;
            creep25YearCalcOutputDataGridAfterIce.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcOutputAfterExtrmLoad;

            creep20YearCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcOutput;
            creep20YearCalcOutputDataGridAfterIce.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcOutputAfterExtrmLoad;

            creep15YearCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcOutput;
            creep15YearCalcOutputDataGridAfterIce.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcOutputAfterExtrmLoad;

            creep10YearCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutput;
            creep10YearCalcOutputDataGridAfterIce.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutputAfterExtrmLoad;

            // The 05 grids show the FiveYrCreep outputs, the last of the six pairs.
            creep05YearCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcOutput;
            creep05YearCalcOutputDataGridAfterIce.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcOutputAfterExtrmLoad;

        }
    }
}
