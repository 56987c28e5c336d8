/*
 * Lets the user pick an overhead conductor from a database-backed list, enter span, weather-case
 * and creep inputs, run the sag calculation, and open or save the whole project as XML.
 * Page_Initialized fills the ConductorProperty table, builds a map from conductor name to list
 * position, and binds the property panels to that table's view. Page_Loaded binds the input panels
 * to calcParams. helper.CalcParamsOrig is the shared project document: Open deserializes it and
 * copies its values into calcParams, and CalcAll copies calcParams back into a newly built tree,
 * runs the controller and navigates to the result page. Save and Close serialize that document.
 * initUTSetc lazily creates helper and calcParams and runs at the start of several handlers, so
 * whichever handler runs first finds them in place.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Navigation;
using System.Xml.Serialization;
using JalriMex;
using Microsoft.Win32;


namespace SagCalcOneInstalation
{
    /// <summary>
    /// Interaction logic for ConductorSelect.xaml
    /// </summary>
    
    public partial class ConductorSelect : Page
    {
        /// <summary>
        /// Typed dataset taken from the page resources in Page_Initialized; its ConductorProperty
        /// table is filled there from the database.
        /// </summary>
        private SagConductorCEDBDataSet sagConductorCEDBDataSet;
        /// <summary>
        /// The same table object as the dataset's ConductorProperty table. The name lookups in
        /// CalcAll_Click and RTSCalcBtn_Click query it, and it is handed to the controller before
        /// each calculation.
        /// </summary>
        private System.Data.DataTable conductorPopertyDataTable;
        /// <summary>
        /// Owns CalcParamsOrig, the project document that Open replaces, CalcAll rebuilds and
        /// recomputes, and Save and Close write out. It is created once by initUTSetc and then
        /// reused.
        /// </summary>
        private SagCalcHelper helper;
        /// <summary>
        /// Holds the values shown in the span, weather and creep panels; Page_Loaded makes it their
        /// DataContext, so edits in those panels land here before CalcAll reads them.
        /// </summary>
        private SagCalcParamAndValidator calcParams;
        /// <summary>
        /// View over the conductor table; its current item drives what the bound property panels
        /// and the combo box show.
        /// </summary>
        private CollectionViewSource conductorPropertyViewSource;
        /// <summary>
        /// Maps each ConcantenatedConductorName to its position in
        /// conductorPropertyViewSource.View. Open uses it to move the selection to the conductor
        /// named in a loaded file.
        /// </summary>
        private Dictionary<string, int> comboBoxDialer;

        /// <summary>
        /// Copies an object by writing it to XML in memory and reading it back. Only members
        /// XmlSerializer handles (public read/write properties and fields) survive, and T needs a
        /// public parameterless constructor.
        /// </summary>
        public static T DeepClone<T>(T obj)
        {
            using (var ms = new System.IO.MemoryStream())
            {
                var serializer = new XmlSerializer(typeof(T));
                serializer.Serialize(ms, obj);
                // Rewinds the stream after writing; without this Deserialize would start at the
                // end of the data and fail.
                ms.Position = 0;

                return (T)serializer.Deserialize(ms);
            }
        }       

        /// <summary>
        /// Null until a project file has been opened or saved. It decides whether Close prompts to
        /// save, and it supplies the folder and name that the Open and Save dialogs start from.
        /// </summary>
        System.IO.FileInfo projectFileInfo = null;

        public ConductorSelect()
        {
            // The constructor calls initUTSetc after InitializeComponent so helper and calcParams
            // exist even when no event handler has created them yet.
            InitializeComponent();
            initUTSetc();
            // Open command
            {
                // Binds the standard Open, Save and Close routed commands at page level, so any
                // menu item or key gesture that raises them inside this page reaches the handlers
                // below.
                CommandBinding cmdBinding = new CommandBinding(ApplicationCommands.Open);
                cmdBinding.Executed += new ExecutedRoutedEventHandler(OpenCommand_Executed);
                this.CommandBindings.Add(cmdBinding);
            }        

            // Save command
            {
                CommandBinding cmdBinding = new CommandBinding(ApplicationCommands.Save);
                cmdBinding.Executed += new ExecutedRoutedEventHandler(SaveCommand_Executed);
                this.CommandBindings.Add(cmdBinding);
            }

            {
                CommandBinding cmdBinding = new CommandBinding(ApplicationCommands.Close);
                cmdBinding.Executed += new ExecutedRoutedEventHandler(CloseCommand_Executed);
                this.CommandBindings.Add(cmdBinding);
            }
        }

        private void CloseCommand_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            // With no project file there is nothing to save to, so the application exits at once
            // without asking.
            if (projectFileInfo == null)
            {
                App.Current.Shutdown();
                return;
            }
            //XML Serialization
            XmlSerializer serializer = new XmlSerializer(typeof(DORVINEXSagCalc));
            // Yes writes the document over the current project file and exits, No exits without
            // writing, and Cancel or dismissing the box returns and leaves the application
            // running.
            MessageBoxResult result = MessageBox.Show("Do you want to save changes?", projectFileInfo.Name, MessageBoxButton.YesNoCancel);
            if (result == MessageBoxResult.Yes)
            {
                // StreamWriter with only a path overwrites the file; the document is written as it
                // stands in helper.CalcParamsOrig, including results from the last calculation.
                System.IO.StreamWriter file = new System.IO.StreamWriter(projectFileInfo.FullName);
                serializer.Serialize(file, helper.CalcParamsOrig);
                file.Close();
                App.Current.Shutdown();                             
            }
            else if (result == MessageBoxResult.No)
                App.Current.Shutdown();
            else
            {
                return;
            }
            
        }

        private void SaveCommand_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            //XML Serialization
            XmlSerializer serializer = new XmlSerializer(typeof(DORVINEXSagCalc));
            // Nothing is saved when helper.CalcParamsOrig is null; in that case no dialog is shown
            // either.
            if (helper.CalcParamsOrig != null)
            {
                SaveFileDialog dlg = new SaveFileDialog();
                //Set filename

                if (projectFileInfo != null)
                {
                    // Re-saving offers the existing project file's folder and name, so accepting
                    // the dialog overwrites that file.
                    dlg.InitialDirectory = projectFileInfo.DirectoryName;
                    dlg.FileName = projectFileInfo.Name;
                }
                else
                {
                    // For a first save the name is built from the conductor name, the span text
                    // and a timestamp. For example, " AB/C®D " with span 600 becomes
                    // "AB.C.D.S600result.out" followed by the time in MM.dd.yyyy.hh.mm.ss form.
                    // Replacing "/" keeps the name from being read as a folder path, and hh is a
                    // 12-hour clock with no AM/PM marker.
                    dlg.InitialDirectory = @"C:\";
                    dlg.FileName = calcParams.ConductorName.Trim().Replace("®", ".").Replace("/", ".")
                        + ".S" + SpanFtTxtBox.Text + "result.out" + DateTime.Now.ToString("MM.dd.yyyy.hh.mm.ss");
                }
                // The dialog offers only .xml files and uses .xml as its default extension.
                dlg.DefaultExt = ".xml";
                dlg.Filter = "Xml documents (.xml)|*.xml";
                // Show save file dialog box
                Nullable<bool> result = dlg.ShowDialog();

                // Process save file dialog box results 
                if (result == true)
                {
                    // Save document 
                   
                    projectFileInfo = new System.IO.FileInfo(dlg.FileName);

                    // Output paths are updated before serializing, so the saved file records its
                    // own folder and full path.
                    helper.CalcParamsOrig.OutputDirectory = projectFileInfo.DirectoryName;
                    helper.CalcParamsOrig.OutputDataXMLFileName = projectFileInfo.FullName;

                    System.IO.StreamWriter file = new System.IO.StreamWriter(projectFileInfo.FullName);
                    serializer.Serialize(file, helper.CalcParamsOrig);
                    file.Close();
                    // The title and the label both show the new path, which confirms the save to
                    // the user.
                    Title = calcParams.ConductorName + " :" + projectFileInfo.FullName + "saved";
                    SaveFileTxtBox.Content = helper.CalcParamsOrig.OutputDataXMLFileName;
                }


            }
        }

        /// <summary>
        /// Lets the user pick an XML project file, replaces helper.CalcParamsOrig with its
        /// contents, and pushes the stored values into calcParams and the conductor selection. Any
        /// exception in that sequence is shown in a message box and the method returns normally.
        /// </summary>
        private void OpenCommand_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            // Create OpenFileDialog 
            Microsoft.Win32.OpenFileDialog dlg = new Microsoft.Win32.OpenFileDialog();

            // Set filter for file extension and default file extension 
            dlg.DefaultExt = ".xml";
            // Starts in the folder of the current project file when there is one, otherwise in
            // C:\.
            dlg.Filter = "Xml documents (.xml)|*.xml";
            if (projectFileInfo != null)
                dlg.InitialDirectory = projectFileInfo.DirectoryName;
            else
                dlg.InitialDirectory = @"C:\";

            // Display OpenFileDialog by calling ShowDialog method 
            Nullable<bool> result = dlg.ShowDialog();


            // Load the selected file into the form 
            if (result == true)
            {
                // Open document 
                try
                {
                    // projectFileInfo is replaced only after the read succeeds. If deserialization
                    // throws, the catch below reports it and the page still points at the previous
                    // file.
                    System.IO.StreamReader file = new System.IO.StreamReader(dlg.FileName);
                    XmlSerializer deserializer = new XmlSerializer(typeof(DORVINEXSagCalc));
                    // The loaded object replaces the previous document as a whole; nothing from
                    // the earlier document is merged in.
                    helper.CalcParamsOrig = (DORVINEXSagCalc)deserializer.Deserialize(file);
                    file.Close();
                    projectFileInfo = new System.IO.FileInfo(dlg.FileName);
                    // The output paths are reset to the file just opened, whatever paths were
                    // stored in it, so a later Save or Close writes back to this file.
                    helper.CalcParamsOrig.OutputDirectory = projectFileInfo.DirectoryName;
                    helper.CalcParamsOrig.OutputDataXMLFileName = projectFileInfo.FullName;

                    // Copies the stored span, inclination and the five weather cases (wind and
                    // ice, wind only, low temperature, high temperature, installation) into
                    // calcParams, field by field. The panels bound to calcParams in Page_Loaded
                    // read these values. Any missing element in the chain throws
                    // NullReferenceException, which the catch below reports.
                    calcParams.ConductorName = helper.CalcParamsOrig.Conductor.ConductorProperty.Name;
                    Title = calcParams.ConductorName + ":" + dlg.FileName;
                    calcParams.SpanFt = helper.CalcParamsOrig.InstallCondition.Sspan;
                    calcParams.InclinationFt = helper.CalcParamsOrig.InstallCondition.Sincline;
                    calcParams.WindIceT = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT;
                    calcParams.WindOnlyT = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT;
                    calcParams.LowTemprT = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT;
                    calcParams.HighTemprT = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT;
                    calcParams.InstallT = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireTempT;                    
                    calcParams.WindIceWindSpeed = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WindVelocity;
                    calcParams.WindOnlyWindSpeed = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WindVelocity;
                    calcParams.LowTempWindSpeed = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WindVelocity;
                    calcParams.HighTempWindSpeed = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WindVelocity;
                    calcParams.InstallWindSpeed = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WindVelocity;
                    calcParams.WindIceIceThickness = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceThickness;
                    calcParams.WindOnlyIceThickness = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireIceThickness;
                    calcParams.WindIceIceDensity = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceDensity;
                    calcParams.WindOnlyIceDensity = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireIceDensity;
                    calcParams.WindIceAirDen = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.AirDensityFactor;
                    calcParams.WindOnlyAirDen = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.AirDensityFactor;
                    calcParams.LowTemprAirDen = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.AirDensityFactor;
                    calcParams.HighTemprAirDen = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.AirDensityFactor;
                    calcParams.InstallAirDen = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.AirDensityFactor;
                    calcParams.WindIceNesc = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.NescConstant;
                    calcParams.WindOnlyNesc = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.NescConstant;
                    calcParams.LowTemprNesc = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.NescConstant;
                    calcParams.HighTemprNesc = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.NescConstant;
                    calcParams.InstallNesc = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.NescConstant;
                    // Each case's PcntRTS maps to the matching RTS field in calcParams; together
                    // with the weather fields above, this mirrors the assignments CalcAll_Click
                    // makes in the opposite direction.
                    calcParams.WindIceRTS = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS;
                    calcParams.WindOnlyRTS = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS;
                    calcParams.LowTemprRTS = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS;
                    calcParams.HighTemprRTS = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS;
					calcParams.InstallRTS = helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS;
                    // Any UseAutoSagging text that contains "Yes" checks the box; every other
                    // value clears it. CalcAll_Click writes exactly "Yes" or "No".
                    if (helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.UseAutoSagging.Contains("Yes"))
                        UseAutoSaging.IsChecked = true;   
                    else
                        UseAutoSaging.IsChecked = false;             
                    
                    int index;                                                            

                    // Names missing from the database leave the selection where it was and ask the
                    // user to reselect; the rest of the loaded values stay in place.
                    if (comboBoxDialer.TryGetValue(calcParams.ConductorName, out index))
                    {
                        // Moving the view's current item moves the selection in every control
                        // bound to this view, including the property panels.
                        conductorPropertyViewSource.View.MoveCurrentToPosition(index);                        
                        // If moving the current item raises the combo box's SelectionChanged, that
                        // handler rewrites ConductorName from the selected row; this line sets it
                        // back to the name stored in the file.
                        calcParams.ConductorName = helper.CalcParamsOrig.Conductor.ConductorProperty.Name;
                    }
                    else
                        MessageBox.Show("Conductor Database doesn't have: " + calcParams.ConductorName +  " please reselect conductor");
                    // Shows the path of the file just opened, which is where Save will suggest
                    // writing.
                    SaveFileTxtBox.Content = helper.CalcParamsOrig.OutputDataXMLFileName;
                   
                }
                catch (Exception ex)
                {
                    // Covers read, parse and missing-element failures alike; only the exception
                    // message is shown.
                    MessageBox.Show("Open command failed " + ex.Message);
                }
            }
        }
       
        
      

        /// <summary>
        /// Rebuilds the whole OneCaseOfInstallation tree from calcParams and fixed run settings,
        /// has the controller calculate it, and navigates to the result page with the shared
        /// helper. Every sub-object is created anew, so results from an earlier run or an opened
        /// file are dropped before the calculation.
        /// </summary>
        private void CalcAll_Click(object sender, RoutedEventArgs e)
        {

            // Does nothing once helper exists, so values already bound to calcParams are kept.
            initUTSetc();

            // Finds the selected conductor's row by its concatenated name; FirstOrDefault yields
            // null for the anonymous result when no row matches. Field<double> cannot return
            // DBNull, so the matching row must have a MaxOpTemp_C value.
            var result = (from condtrPropty in conductorPopertyDataTable.AsEnumerable()
                          where condtrPropty.Field<string>("ConcantenatedConductorName") == calcParams.ConductorName
                          select new
                          {                              
                              maxoptemp = condtrPropty.Field<double>("MaxOpTemp_C"),                              
                          }).FirstOrDefault();
            // Without a matching row the calculation is not started and the document is left
            // unchanged.
            if (result == null)
            {
                MessageBox.Show("No conductor found in database by the name:" + calcParams.ConductorName);
                return;
            }

            helper.CalcParamsOrig.Conductor.Name = calcParams.ConductorName;
            helper.CalcParamsOrig.InstallCondition.Sspan = calcParams.SpanFt;           
            helper.CalcParamsOrig.InstallCondition.Sincline = calcParams.InclinationFt;

            // The end temperature for every temperature sweep below is one degree under the
            // conductor's maximum operating temperature. For example, 250 becomes 249.0 and then
            // Convert.ToInt16 gives 249. Convert.ToInt16 rounds halves to even (74.5 gives 74) and
            // throws OverflowException outside the Int16 range.
            double maxOpTmep = result.maxoptemp - 1.0;

            
            // Replacing OneCaseOfInstallation throws away all of its previous children, including
            // any earlier results.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation = new DORVINEXSagCalcConductorOneCaseOfInstallation();

            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria = new DORVINEXSagCalcConductorOneCaseOfInstallationAutoSaggingCriteria();
            //installation
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation = new SingleAutoSaggingCriteriaType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS = calcParams.InstallRTS;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase = new SingleWeatherCaseType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireTempT = calcParams.InstallT;
            // The installation case always has zero ice thickness and density, whatever the panels
            // hold.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireIceThickness = 0;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireIceDensity = 0;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WindVelocity = calcParams.InstallWindSpeed;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.AirDensityFactor = calcParams.InstallAirDen;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.NescConstant = calcParams.InstallNesc;
            // IsChecked.Value requires the check box to hold true or false. The Yes/No string and
            // the installation description written here are what Open later reads back to set the
            // box.
            if (UseAutoSaging.IsChecked.Value)
            {
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.UseAutoSagging = "Yes";
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.Description = "Installation AutoSag";
            }
            else
            {
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.UseAutoSagging = "No";
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.Description = "Installation Default";
            }
            //low temperature
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature = new SingleAutoSaggingCriteriaType();
            // The low- and high-temperature cases set temperature, wind, air density and
            // NescConstant only; ice thickness and density keep whatever SingleWeatherCaseType
            // starts them with.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS = calcParams.LowTemprRTS;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase = new SingleWeatherCaseType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT = calcParams.LowTemprT;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WindVelocity = calcParams.LowTempWindSpeed;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.AirDensityFactor = calcParams.LowTemprAirDen;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.NescConstant = calcParams.LowTemprNesc;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.Description = "LowTemperature";
            //high temperature
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature = new SingleAutoSaggingCriteriaType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS = calcParams.HighTemprRTS;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase = new SingleWeatherCaseType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT = calcParams.HighTemprT;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WindVelocity = calcParams.HighTempWindSpeed;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.NescConstant = calcParams.HighTemprNesc;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.AirDensityFactor = calcParams.HighTemprAirDen;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.Description = "HighTemperature";
            //Winad and Ice
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad = new SingleAutoSaggingCriteriaType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS = calcParams.WindIceRTS;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase = new SingleWeatherCaseType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceThickness = calcParams.WindIceIceThickness;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WindVelocity = calcParams.WindIceWindSpeed;
            // The weather case was created just above, so after this check the field always equals
            // calcParams.WindIceIceDensity: it is assigned when it differs and is already equal
            // when it doesn't. The same holds for the air-density checks below.
            if (calcParams.WindIceIceDensity != helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceDensity)
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireIceDensity = calcParams.WindIceIceDensity;
            if (calcParams.WindIceAirDen != helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.AirDensityFactor)
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.AirDensityFactor = calcParams.WindIceAirDen;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT = calcParams.WindIceT;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.NescConstant = calcParams.WindIceNesc;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.Description = "Wind And Ice";
            //Wind Only
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad = new SingleAutoSaggingCriteriaType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS = calcParams.WindOnlyRTS;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase = new SingleWeatherCaseType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WindVelocity = calcParams.WindOnlyWindSpeed;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT = calcParams.WindOnlyT;
            // Unlike the installation case, the wind-only case carries the ice thickness and
            // density entered for it.
            if (calcParams.WindOnlyAirDen != helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.AirDensityFactor)
                helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.AirDensityFactor = calcParams.WindOnlyAirDen;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireIceThickness = calcParams.WindOnlyIceThickness;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireIceDensity = calcParams.WindOnlyIceDensity;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.NescConstant = calcParams.WindOnlyNesc;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.Description = "Wind Only";
            //initial installation
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.InitialInstallation = new AllCalculationType();

            //string level
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc = new DORVINEXSagCalcConductorOneCaseOfInstallationStringingChartCalc();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput = new DORVINEXSagCalcConductorOneCaseOfInstallationStringingChartCalcStringingChartInput();
            // The stringing chart sweep starts at -10, while the after-load, after-ice and creep
            // sweeps start at -40. Both end at the same derived temperature, for example 249 for a
            // 250 maximum.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.StartTemperature = -10;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.Iteration = 20;
            //after load
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc = new DORVINEXSagCalcConductorOneCaseOfInstallationAfterLoadCalc();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc.AfterLoadCalcInput = new AfterLoadCalculationTypeAfterLoadCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc.AfterLoadCalcInput.Iteration = 20;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc.AfterLoadCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc.AfterLoadCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterLoadCalc.AfterLoadCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            //knee point
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation = new AllCalculationType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.Iteration = 20;
            //Ice + cold
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.WindIceAndColdTSag = new DORVINEXSagCalcConductorOneCaseOfInstallationWindIceAndColdTSag();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.Iteration = 20;
            //After icing load
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc = new DORVINEXSagCalcConductorOneCaseOfInstallationAfterWindIceLoadCalc();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput = new AfterLoadCalculationTypeAfterLoadCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput.Iteration = 20;
            //creep
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc = new DORVINEXSagCalcConductorOneCaseOfInstallationYearCreepCalc();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.Iteration = 20;
            // The creep temperature is held as a decimal in the document, so the calcParams value
            // is cast here.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepTemperature = (decimal)calcParams.CreepT;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA = calcParams.CreepA;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb = calcParams.Creepb;
                //30
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep = new CreepYearType();
            // Six creep horizons are configured (30, 25, 20, 15, 10 and 5 years), each with the
            // same -40 start, 5-degree step and derived end temperature.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYear = 30;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
                //25
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep = new CreepYearType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYear = 25;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            //20
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep = new CreepYearType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYear = 20;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            //15
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep = new CreepYearType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYear = 15;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            //10
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep = new CreepYearType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYear = 10;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);
            //5
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep = new CreepYearType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYear = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput.StartTemperature = -40;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput.TemperatuteStep = 5;
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcInput.EndTemperature = Convert.ToInt16(maxOpTmep);

            //temperature at max sag
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation = new AllCalculationType();
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.Iteration = 20;
            // The sag value here is a fixed constant, not taken from any input on this page.
            helper.CalcParamsOrig.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.SagFt.Value = 42.7;
            
            // The controller is given the conductor table before the calculation, so it calculates
            // with the same rows this page loaded.
            helper.controller.ConductorTable = conductorPopertyDataTable;
            // performCalc returns the document that then replaces helper.CalcParamsOrig; later
            // saves write that returned object.
            helper.CalcParamsOrig = helper.controller.performCalc(helper.CalcParamsOrig);
            // The result page gets the same helper instance through its constructor and the
            // setter, so it works on the document just calculated.
            InitInstallAndStringChart test = new InitInstallAndStringChart(helper);
            test.setSagCalcHelper(helper);
            // NavigationService is only available while this page is hosted in a navigation
            // container such as a Frame or NavigationWindow.
            this.NavigationService.Navigate(test);
        }       

        /// <summary>
        /// Opens a separate, non-modal window for the RTS calculation, using the selected
        /// conductor's rated strength and weight together with the span and installation RTS
        /// currently in calcParams.
        /// </summary>
        private void RTSCalcBtn_Click(object sender, RoutedEventArgs e)
        {
            var result = (from condtrPropty in conductorPopertyDataTable.AsEnumerable()
                          where condtrPropty.Field<string>("ConcantenatedConductorName") == calcParams.ConductorName
                          select new
                          {
                              // Weight is stored per thousand feet and is divided here to get a
                              // per-foot value; for example, 1094 lb/kft becomes 1.094 lb/ft.
                              uts = condtrPropty.Field<double>("TotalRTS_lbf"),
                              unitWeight = condtrPropty.Field<double>("TotalNominalWeight_lbpkft") / 1000.0,
                          }).FirstOrDefault();
            if (result == null)
            {
                // With no matching conductor only the message appears and no window opens.
                MessageBox.Show("No conductor found in database by the name:" + calcParams.ConductorName);               
            }
            else
            {
                double span = calcParams.SpanFt;
                double RTS = calcParams.InstallRTS;                
                WindowRTSCalc window = new WindowRTSCalc(result.unitWeight, span, result.uts, RTS);
                window.Show();
            }
        }

     //comboBox value change
        private void concantenated_Conductor_NameComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Selection can change while the page is still being built, so this makes sure
            // calcParams exists before it is written below.
            initUTSetc();

            // The generated field for the combo box can still be null if the event fires while the
            // XAML is loading.
            if (concantenated_Conductor_NameComboBox != null)
            {
                // Items come from the conductor table's view, so each selected item is a
                // DataRowView; anything else is ignored.
                DataRowView selectedRow = concantenated_Conductor_NameComboBox.SelectedItem as DataRowView;
                if (selectedRow != null)
                {
                    calcParams.ConductorName = selectedRow["ConcantenatedConductorName"].ToString();                             
                }
            }

        }

        /// <summary>
        /// Loads every conductor row from the database, indexes the rows by name, and binds the
        /// property panels to the table's view. It has to run before Open can look up a conductor
        /// by name.
        /// </summary>
        private void Page_Initialized(object sender, EventArgs e)
        {
            // FindResource throws if the XAML does not define this resource key.
            sagConductorCEDBDataSet = ((SagConductorCEDBDataSet)(this.FindResource("sagConductorCEDBDataSet")));
            // Load data into the table ConductorProperty. You can modify this code as needed.
            SagConductorCEDBDataSetTableAdapters.ConductorPropertyTableAdapter sagConductorCEDBDataSetConductorPropertyTableAdapter = new SagConductorCEDBDataSetTableAdapters.ConductorPropertyTableAdapter();
            // Fill runs the adapter's query against the database, so the list shows whatever the
            // ConductorProperty table holds when the page is created.
            sagConductorCEDBDataSetConductorPropertyTableAdapter.Fill(sagConductorCEDBDataSet.ConductorProperty);
            conductorPopertyDataTable = sagConductorCEDBDataSet.Tables["ConductorProperty"];
            conductorPropertyViewSource = ((System.Windows.Data.CollectionViewSource)(this.FindResource("conductorPropertyViewSource")));
            // Walking the view from its first item records each row's position in view order. For
            // example, three rows map to positions 0, 1 and 2; those positions are what
            // MoveCurrentToPosition in Open expects.
            conductorPropertyViewSource.View.MoveCurrentToFirst();
           
            // Creating the map here when it is absent keeps this handler from depending on whether
            // initUTSetc has already run.
            if (comboBoxDialer == null)
                comboBoxDialer = new Dictionary<string, int>();
            while (!(conductorPropertyViewSource.View.IsCurrentAfterLast))
            {
                DataRowView currentRow = (DataRowView)conductorPropertyViewSource.View.CurrentItem;
                string aname = currentRow["ConcantenatedConductorName"].ToString();
                // Dictionary.Add throws ArgumentException on a repeated key, so every
                // ConcantenatedConductorName in the table must be distinct.
                comboBoxDialer.Add(aname,conductorPropertyViewSource.View.CurrentPosition);
               
                conductorPropertyViewSource.View.MoveCurrentToNext();
            }
            // The loop leaves the view past its last item; moving back to the first row gives the
            // panels and combo box a valid current conductor.
            conductorPropertyViewSource.View.MoveCurrentToFirst();
     
            SaveFileTxtBox.Content = "";

            // All four property panels share the one view, so they always show the same conductor
            // as the current item.
            ConductorParam.DataContext = conductorPropertyViewSource.View;
            ConductorProps.DataContext = conductorPropertyViewSource.View;
            ConductorProps2.DataContext = conductorPropertyViewSource.View;
            ConductorProps3.DataContext = conductorPropertyViewSource.View;
            
        }

        /// <summary>
        /// Runs each time the page is loaded, including when navigation returns to it. initUTSetc
        /// only creates objects the first time, so later loads rebind the same calcParams and its
        /// values are kept.
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            initUTSetc();
            InstallSpanInfo.DataContext = calcParams;           
            DominateWeatherCondition.DataContext = calcParams;            
            CreepCondition.DataContext = calcParams;
        }       

        /// <summary>
        /// Reports a binding validation failure from the input panels as soon as it is added; the
        /// Removed action is ignored, so clearing an error shows nothing.
        /// </summary>
        private void InstallParam_Error(object sender, ValidationErrorEventArgs e)
        {
            if (e.Action == ValidationErrorEventAction.Added)
            {
                MessageBox.Show(e.Error.ErrorContent.ToString());
            }
        }

        /// <summary>
        /// Creates helper, calcParams and the empty document skeleton only when helper is still
        /// null; every later call returns without changes.
        /// </summary>
        private void initUTSetc()
        {
            if (helper == null)
            {
                helper = new SagCalcHelper();
                calcParams = new SagCalcParamAndValidator();
                
                // The name map may already exist if Page_Initialized ran first; it is kept then,
                // so its entries survive.
                if (comboBoxDialer == null)
                    comboBoxDialer = new Dictionary<string, int>();
                 // Default output location comes from application settings; the file name is that
                 // folder plus "SagCalcresult.out", a MM.dd.yyyy.hh.mm.ss timestamp and ".xml".
                 // Open and Save later replace both paths with the chosen file's.
                 helper.CalcParamsOrig.OutputDirectory = Properties.Settings.Default.OutLogDir;
                 helper.CalcParamsOrig.OutputDataXMLFileName = helper.CalcParamsOrig.OutputDirectory + System.IO.Path.DirectorySeparatorChar + "SagCalcresult.out" + DateTime.Now.ToString("MM.dd.yyyy.hh.mm.ss")+ ".xml";
                 // Creating Conductor, InstallCondition and ConductorProperty up front lets
                 // CalcAll_Click assign through these paths without null checks.
                 helper.CalcParamsOrig.Conductor = new DORVINEXSagCalcConductor();
                 helper.CalcParamsOrig.InstallCondition = new DORVINEXSagCalcInstallCondition();
                 helper.CalcParamsOrig.Conductor.ConductorProperty = new ConductorProperty();
            }
        }        
    }
}
