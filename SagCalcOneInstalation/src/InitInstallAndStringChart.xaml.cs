/*
 * Shows the results of one installation case taken from a shared SagCalcHelper. When the page
 * loads, it binds itself to the helper's CalcParamsOrig and binds the stringing chart and the two
 * after-load output grids to their output collections. It also fills WorstWeaCName from the
 * controlling weather case. The creep button hands the same helper to CreepAnalysisPage, so both
 * pages read and change one calculation object. The helper has to be set before the Loaded event
 * fires, because Page_Loaded_1 reads through it without checks.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;

namespace SagCalcOneInstalation
{
    /// <summary>
    /// Interaction logic for InitInstallAndStringChart.xaml
    /// </summary>
    public partial class InitInstallAndStringChart : Page
    {
        /// <summary>
        /// Shared with the pages this one opens; it is passed on as the same instance, not copied.
        /// </summary>
        private SagCalcHelper myPageHelper;

        public InitInstallAndStringChart(SagCalcHelper inHelper)
        {
            InitializeComponent();
            myPageHelper = inHelper;
        }

        /// <summary>
        /// Replacing the helper after load does not rebind anything, because the data contexts are
        /// only set in Page_Loaded_1.
        /// </summary>
        public void setSagCalcHelper(SagCalcHelper inHelper)
        {
            this.myPageHelper = inHelper;
        }

        //client code
        private void InitialnstallDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void Page_Loaded_1(object sender, RoutedEventArgs e)
        {
            // The page context is the whole calculation, so XAML bindings without their own source
            // resolve against it; each grid below gets its own narrower context.
            this.DataContext = myPageHelper.CalcParamsOrig;
            this.stringingChartOutoutDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartOutout;
            this.afterLoadCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc.AfterLoadCalcOutput;
            this.afterWindIceLoadCalcOutputDataGrid.DataContext = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcOutput;
            // The weather cases are tested in a fixed order: gust, ice, low temperature, then high
            // temperature. The first whose IsControlling is above zero names the case, so if ice
            // and high temperature are both 1, ice wins. If none is positive, the text is Install.
            if (myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.IsControlling > 0)
            {
                this.WorstWeaCName.Text = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.Description;
            }
            else if (myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.IsControlling > 0)
            {
                this.WorstWeaCName.Text = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.Description;
            }
            else if (myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.IsControlling > 0)
            {
                this.WorstWeaCName.Text = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.Description;
            }
            else if (myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.IsControlling > 0)
            {
                this.WorstWeaCName.Text = myPageHelper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.Description;
            }
            else
                this.WorstWeaCName.Text = "Install";
        }

        private void afterWindIceLoadCalcOutputDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void afterWindIceLoadCalcOutputDataGrid_MouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {

        }

        private void ButtonWindIceLoadPlot_Click(object sender, RoutedEventArgs e)
        {

        }

        private void afterLoadCalcOutputDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void afterLoadCalcOutputDataGrid_MouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {

        }

        private void BtnToCreep_Click(object sender, RoutedEventArgs e)
        {
            CreepAnalysisPage crpPege = new CreepAnalysisPage(myPageHelper);
            crpPege.setSagCalcHelper(myPageHelper);
            NavigationService.Navigate(crpPege);
        }

        private void stringingChartOutoutDataGrid_MouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {

        }
}
}
