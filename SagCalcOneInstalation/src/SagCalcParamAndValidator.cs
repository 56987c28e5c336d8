/*
 * Holds the inputs for a single sag calculation and checks each value as it is set, so a
 * data-bound form can show the value and its validation messages together. Each numeric setter
 * follows the same order: store the value, compare it with that property's limits, then either
 * record an error list or drop any earlier one, and finally raise PropertyChanged. Errors live in
 * one dictionary keyed by property name, which GetErrors and HasErrors both read. Field
 * initializers bypass the setters, so a new instance starts with no recorded errors whatever its
 * defaults are.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace SagCalcOneInstalation
{
public class SagCalcParamAndValidator : INotifyPropertyChanged, INotifyDataErrorInfo
{
    /// <summary>
    /// Maps a property name to its current messages; a key exists only while that property's last
    /// assigned value failed its check, because every passing assignment removes the key.
    /// </summary>
    private Dictionary<String, List<String>> errors = new Dictionary<string, List<string>>();
    /// <summary>
    /// Backing value for ConductorName, the only property here whose setter does no validation and
    /// never touches the error dictionary.
    /// </summary>
    private string _conductorName;

    public event PropertyChangedEventHandler PropertyChanged;
    /// <summary>
    /// Raises PropertyChanged with the given arguments; each setter calls it last, after the error
    /// state has been updated, so listeners that re-read the errors see the new state.
    /// </summary>
    public void OnPropertyChanged(PropertyChangedEventArgs e)
    {
        if (PropertyChanged != null)
        {
            PropertyChanged(this, e);
        }
    }
        /// <summary>
        /// Raised by SetErrors and ClearErrors with the affected property name, which lets a
        /// binding re-query GetErrors for just that property.
        /// </summary>
        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

    /// <summary>
    /// Replaces rather than merges: the Remove before Add stops Dictionary.Add from throwing on a
    /// second failing assignment, so a property only ever holds the messages from its latest check.
    /// </summary>
    private void SetErrors(string propertyName, List<string> propertyErrors)
    {
        // Clear any errors that already exist for this property.
        errors.Remove(propertyName);
        // Add the list collection for the specified property.
        errors.Add(propertyName, propertyErrors);
        // Raise the error-notification event.
        if (ErrorsChanged != null)
            ErrorsChanged(this, new DataErrorsChangedEventArgs(propertyName));
    }
    /// <summary>
    /// Removing a missing key is harmless, so this runs on every passing assignment and raises
    /// ErrorsChanged each time, even when the property had no error before.
    /// </summary>
    private void ClearErrors(string propertyName)
    {
            // Remove all errors.
        errors.Remove(propertyName);
            // Raise the error-notification event.
        if (ErrorsChanged != null)
               ErrorsChanged(this, new DataErrorsChangedEventArgs(propertyName));
            }
    /// <summary>
    /// Serves both whole-object and per-property queries; callers get back the stored lists
    /// themselves, so later SetErrors calls replace entries rather than altering a list already
    /// handed out.
    /// </summary>
    public IEnumerable GetErrors(string propertyName)
    {
        // Return any errors.
        if (String.IsNullOrEmpty(propertyName))
        {
            // A null or empty name asks for entity-level errors; the result is the dictionary's
            // value collection, so each item is a List<string> for one property, not a single
            // message string.
            return errors.Values;
        }
        else
        {
            if (errors.ContainsKey(propertyName))
            {
                // For example, after SpanFt is set to 50 this returns the one-message list stored
                // under "SpanFt"; a name with no current error falls through to return null.
                return errors[propertyName];
            }
            else
                return null;
    }
    }
    /// <summary>
    /// True while at least one property's last assignment failed; the entry count equals the number
    /// of failing properties, because each property maps to at most one key.
    /// </summary>
    public bool HasErrors
    {
        get {

            return (errors.Count > 0);
        }
            }

    /// <summary>
    /// Starts at 1000, above the 100 limit; since initializers skip the setter, the limit is only
    /// checked once SpanFt is assigned.
    /// </summary>
    private double _spanFt = 1000;
    // Conductor Name
    public string ConductorName
    {
        get { return _conductorName; }
        set
        {
            _conductorName = value;
            OnPropertyChanged(new PropertyChangedEventArgs("ConductorName"));
        }
    }
    // Span (Ft).
    public double SpanFt
    {
        get { return _spanFt; }
        set
        {
            // The value is stored even when it fails the check, so the getter returns the rejected
            // value and the form keeps showing what the user typed alongside the message.
            _spanFt = value;
            // Strictly below 100 fails: 99.9 records the error, while exactly 100 passes and
            // clears it.
            if (_spanFt < 100.0)
            {
                List<string> list = new List<string>();
                list.Add("The Span must be bigger than 100 ft");
                SetErrors("SpanFt", list);
            }
            else
            {
                ClearErrors("SpanFt");
            }
            // Raised in both branches, so every assignment produces one ErrorsChanged followed by
            // one PropertyChanged.
            OnPropertyChanged(new PropertyChangedEventArgs("SpanFt"));
        }
    }

    private double _inclinationFt=0;
    // Inclination (Ft).
    public double InclinationFt
    {
        get { return _inclinationFt; }
        set
        {
            _inclinationFt = value;
            // Only negative values fail; zero is accepted and clears any earlier error for
            // InclinationFt.
            if (_inclinationFt < 0.0)
            {
                List<string> list = new List<string>();
                list.Add("The Inclination Span must be positive");
                SetErrors("InclinationFt", list);
            }
            else
            {
                ClearErrors("InclinationFt");
            }
            OnPropertyChanged(new PropertyChangedEventArgs("InclinationFt"));
        }
    }

    private double _windIceRTS = 0.3;
    //Wind/Ice Rated Tensile Strength %
    public double WindIceRTS
    {
        get { return _windIceRTS; }
        set
        {
            _windIceRTS = value;
            // The check passes the whole closed range 0 to 1, so 0.0 and 1.0 clear the error and
            // 1.0001 or -0.01 record it; the ratio is stored as a fraction, with the default 0.3
            // being thirty percent.
            if ((_windIceRTS > 1.00) || (_windIceRTS < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Ice RTS % not in the range 0 to 0.9999 ");
                SetErrors("WindIceRTS", list);
            }
                
            else
                ClearErrors("WindIceRTS");

            OnPropertyChanged(new PropertyChangedEventArgs("WindIceRTS"));
           
        }
    }

    private double _windOnlyRTS = 0.3;
    // Wind Only Rated Tensile Strength %
    public double WindOnlyRTS
    {
        get { return _windOnlyRTS; }
        set
        {
            _windOnlyRTS = value;
            // Same closed 0 to 1 check as WindIceRTS, kept under its own key so the two loading
            // cases report their errors separately.
            if ((_windOnlyRTS > 1.00) || (_windOnlyRTS < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Only RTS % not in the range 0 to 0.9999 ");
                SetErrors("WindOnlyRTS", list);
            }
                
            else
                ClearErrors("WindOnlyRTS");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyRTS"));
            
        }
    }

    private double _lowTemprRTS = 0.3;
    // Low Temperature Rated Tensile Strength %
    public double LowTemprRTS
    {
        get { return _lowTemprRTS; }
        set
        {
            _lowTemprRTS = value;
            // Same closed 0 to 1 fraction check as the other RTS properties, stored under
            // "LowTemprRTS".
            if ((_lowTemprRTS > 1.00) || (_lowTemprRTS < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Low Temperature RTS % not in the range 0 to 0.9999 ");
                SetErrors("LowTemprRTS", list);
            }
                
            else
                ClearErrors("LowTemprRTS");
            OnPropertyChanged(new PropertyChangedEventArgs("LowTemprRTS"));
        }
    }

   private double _highTemprRTS = 0.3;
    // Hight temperature Rated Tensile Strength %
    public double HighTemprRTS
    {
        get { return _highTemprRTS; }
        set
        {
            _highTemprRTS = value;
            // Same closed 0 to 1 fraction check as the other RTS properties, stored under
            // "HighTemprRTS".
            if ((_highTemprRTS > 1.00) || (_highTemprRTS < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("High Temperature RTS % not in the range 0 to 0.9999 ");
                SetErrors("HighTemprRTS", list);
            }
          
            else
                ClearErrors("HighTemprRTS");
            OnPropertyChanged(new PropertyChangedEventArgs("HighTemprRTS"));
        }
    }

    /// <summary>
    /// Defaults to 0.15, half the 0.3 default used by the other RTS properties.
    /// </summary>
    private double _installRTS = 0.15;
    // Install Rated Tensile Strength %
    public double InstallRTS
    {
        get { return _installRTS; }
        set
        {
            _installRTS = value;
            // Same closed 0 to 1 fraction check as the other RTS properties, stored under
            // "InstallRTS".
            if ((_installRTS > 1.00) || (_installRTS < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Install Temperature RTS % not in the range 0 to 0.9999 ");
                SetErrors("InstallRTS", list);
            }
                
            else
                ClearErrors("InstallRTS");
            OnPropertyChanged(new PropertyChangedEventArgs("InstallRTS"));
        }
    }

    private double _windIceIceThickness = 1.00;
    // Wind/Ice Ice Thickness, (0-10).
    public double WindIceIceThickness
    {
        get { return _windIceIceThickness; }
        set
        {
            _windIceIceThickness = value;
            // Accepts 0 through 10 inclusive; for example 10.0 clears the error and 10.5 records
            // it.
            if ((_windIceIceThickness > 10.00) || (_windIceIceThickness < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Ice Thickness not in the range 0 to 10.0 inch ");
                SetErrors("WindIceIceThickness", list);
            }
                
            else
                ClearErrors("WindIceIceThickness");
            OnPropertyChanged(new PropertyChangedEventArgs("WindIceIceThickness"));
        }
    }

    /// <summary>
    /// Defaults to zero, unlike the wind-and-ice case, which starts at 1.00.
    /// </summary>
    private double _windOnlyIceThickness=0;
    // Wind Only Ice Thickness 0-10
    public double WindOnlyIceThickness
    {
        get { return _windOnlyIceThickness; }
        set
        {
            _windOnlyIceThickness = value;
            // Same 0 to 10 inclusive range as WindIceIceThickness, tracked under its own key.
            if ((_windOnlyIceThickness > 10.00) || (_windOnlyIceThickness < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Ice Thickness not in the range 0 to 10.0 inch ");
                SetErrors("WindOnlyIceThickness", list);
            }
                
            else
                ClearErrors("WindOnlyIceThickness");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyIceThickness"));
        }
    }

   private double _windOnlyIceDensity = 56.6563;

    //Wind Only Ice Density
    public double WindOnlyIceDensity
    {
        get { return _windOnlyIceDensity; }
        set
        {
            _windOnlyIceDensity = value;
            // Only negative values fail, so zero passes.
            if ((_windOnlyIceDensity<0.00))
            {
                List<string> list = new List<string>();
                list.Add("Ice Density must be positive ");
                SetErrors("WindOnlyIceDensity", list);
            }
                
            else
                ClearErrors("WindOnlyIceDensity");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyIceDensity"));
      }
    }

    private double _windIceIceDensity = 56.6563;
    // Wind Ice Ice Density
    public double WindIceIceDensity
    {
        get { return _windIceIceDensity; }
        set
        {
            _windIceIceDensity = value;
            // Only negative values fail, so zero passes; the default matches WindOnlyIceDensity.
            if ((_windIceIceDensity < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Ice Density must be positive ");
                SetErrors("WindIceIceDensity", list);
            }
            else
                ClearErrors("WindIceIceDensity");
            OnPropertyChanged(new PropertyChangedEventArgs("WindIceIceDensity"));
        }
    }

    private double _windIceAirDen = 0.00256;
    // Wind Ice Air Density
    public double WindIceAirDen
    {
        get { return _windIceAirDen; }
        set
        {
            _windIceAirDen = value;
            // Only a negative value records an error; zero passes, and there is no upper bound.
            if ((_windIceAirDen < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Air Density must be positive ");
                SetErrors("WindIceAirDen", list);
            }
                
            else
                ClearErrors("WindIceAirDen");
            OnPropertyChanged(new PropertyChangedEventArgs("WindIceAirDen"));
        }
    }

    private double _windOnlyAirDen = 0.00256;
    // Wind Only Air Density
    public double WindOnlyAirDen
    {
        get { return _windOnlyAirDen; }
        set
        {
            _windOnlyAirDen = value;
            // Only a negative value fails and zero passes, matching the other air density setters.
            if ((_windOnlyAirDen < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Air Density must be positive ");
                SetErrors("WindOnlyAirDen", list);
            }
                
            else
                ClearErrors("WindOnlyAirDen");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyAirDen"));
        }
    }

    private double _lowTemprAirDen = 0.00256;

    // Low Temperature Air Density
    public double LowTemprAirDen
    {
        get { return _lowTemprAirDen; }
        set
        {
            _lowTemprAirDen = value;
            // Only a negative value fails and zero passes, matching the other air density setters.
            if ((_lowTemprAirDen < 0.00))
            {
                List<string> list = new List<string>();
               list.Add("Air Density must be positive ");
               SetErrors("LowTemprAirDen", list);
            }
                
            else
                ClearErrors("LowTemprAirDen");
            OnPropertyChanged(new PropertyChangedEventArgs("LowTemprAirDen"));
        }
    }
    private double _highTemprAirDen = 0.00256;

    // High Temperature Air Density
    public double HighTemprAirDen
    {
        get { return _highTemprAirDen; }
        set
        {
            _highTemprAirDen = value;
            // Only a negative value fails and zero passes, matching the other air density setters.
            if ((_highTemprAirDen < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Air Density must be positive ");
                SetErrors("HighTemprAirDen", list);
            }
                
            else
                ClearErrors("HighTemprAirDen");
            OnPropertyChanged(new PropertyChangedEventArgs("HighTemprAirDen"));
        }
    }

   private double _installAirDen = 0.00256;

    // Install Air Density
    public double InstallAirDen
    {
        get { return _installAirDen; }
        set
        {
            _installAirDen = value;
            // Only a negative value fails and zero passes, matching the other air density setters.
            if ((_installAirDen < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Air Density must be positive ");
                SetErrors("InstallAirDen", list);
            }
                
            else
                ClearErrors("InstallAirDen");
            OnPropertyChanged(new PropertyChangedEventArgs("InstallAirDen"));
        }
    }
       
    // Wind Ice Nesc Factor
    private double _windIceNesc = 0;
    /// <summary>
    /// The factor defaults to zero and only negative values are rejected, so zero is valid here;
    /// there is no upper limit.
    /// </summary>
    public double WindIceNesc
    {
        get { return _windIceNesc; }
        set
        {
            _windIceNesc = value;
            if ((_windIceNesc < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Safety Factor must be positive ");
                SetErrors("WindIceNesc", list);
            }
                
            else
                ClearErrors("WindIceNesc");
            OnPropertyChanged(new PropertyChangedEventArgs("WindIceNesc"));
        }
    }


    private double _windOnlyNesc = 0;
    // Wind Only Nesc Factor
    public double WindOnlyNesc
    {
        get { return _windOnlyNesc; }
        set
        {
            _windOnlyNesc = value;
            // Only negative values fail, as with WindIceNesc; the default of zero passes.
            if ((_windOnlyNesc < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Safety Factor must be positive ");
                SetErrors("WindOnlyNesc", list);
            }
                
            else
                ClearErrors("WindOnlyNesc");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyNesc"));
        }
    }

    private double _lowTemprNesc = 0;
    // Low Temp = Nesc Factor
    public double LowTemprNesc
    {
        get { return _lowTemprNesc; }
        set
        {
            _lowTemprNesc = value;
            // Only negative values fail, as with WindIceNesc; the default of zero passes.
            if ((_lowTemprNesc < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Safety Factor must be positive ");
                SetErrors("LowTemprNesc", list);
            }
                
            else
                ClearErrors("LowTemprNesc");
            OnPropertyChanged(new PropertyChangedEventArgs("LowTemprNesc"));
        }
    }

    private double _highTemprNesc = 0;
    // High Temp - Nesc Factor

    public double HighTemprNesc
    {
        get { return _highTemprNesc; }
        set
        {
            _highTemprNesc = value;
            // Only negative values fail, as with WindIceNesc; the default of zero passes.
            if ((_highTemprNesc < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Safety Factor must be positive ");
                SetErrors("HighTemprNesc", list);
            }
                
            else
                ClearErrors("HighTemprNesc");
            OnPropertyChanged(new PropertyChangedEventArgs("HighTemprNesc"));
        }
    }

    private double _installNesc = 0;
    // Install - Nesc Factor

    public double InstallNesc
    {
        get { return _installNesc; }
        set
        {
            _installNesc = value;
            // Only negative values fail, as with WindIceNesc; the default of zero passes.
            if ((_installNesc < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Safety Factor must be positive ");
                SetErrors("InstallNesc", list);
            }
                
            else
                ClearErrors("InstallNesc");
            OnPropertyChanged(new PropertyChangedEventArgs("InstallNesc"));
        }
    }

    // Creep Temp (C)
    double _creepT = 50;
    /// <summary>
    /// Accepts -100 through 200 inclusive; the default 50 sits inside that range.
    /// </summary>
    public double CreepT
    {
        get { return _creepT; }
        set
        {
            _creepT = value;
            if ((_creepT > 200.00) || (_creepT < -100.00))
            {
                List<string> list = new List<string>();
                list.Add("Creep Temperature Range -100 to 200 C ");
                SetErrors("CreepT", list);
                }
                
            else
                ClearErrors("CreepT");
            OnPropertyChanged(new PropertyChangedEventArgs("CreepT"));
        }
    }
    
    // Creep A (0-1)
    private double _creepA = 0.100;
    public double CreepA
    {
        get { return _creepA; }
        set
        {
            _creepA = value;
            // Closed range 0 to 1, so 1.0 passes and 1.01 records the error.
            if ((_creepA > 1.00) || (_creepA < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("CreepA Range 0.0 to 0.99 "); 
                SetErrors("CreepA", list);
                }
                
            else
                ClearErrors("CreepA");
            OnPropertyChanged(new PropertyChangedEventArgs("CreepA"));
        }
    }

     private double _creepb = 0.200;
     /// <summary>
     /// Same closed 0 to 1 check as CreepA, under the key "Creepb".
     /// </summary>
     public double Creepb
        {
        get { return _creepb; }
        set
        {
            _creepb = value;
            if ((_creepb > 1.00) || (_creepb < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Creepb Range 0.0 to 0.99 "); 
                SetErrors("Creepb", list);
                }
                
            else
                ClearErrors("Creepb");
            OnPropertyChanged(new PropertyChangedEventArgs("Creepb"));
        }
    }

    private double _windIceWindSpeed = 0;
     // Wind/Ice Wind Speed
    public double WindIceWindSpeed
    {
        get { return _windIceWindSpeed; }
        set
        {
            _windIceWindSpeed = value;
            // Accepts 0 through 100 inclusive; the default here is zero, so this case starts with
            // no wind.
            if ((_windIceWindSpeed > 100.00) || (_windIceWindSpeed < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Speed not in the range 0 to 100 mile per hour ");
                SetErrors("WindIceWindSpeed", list);
            }
                
            else
                ClearErrors("WindIceWindSpeed");
            OnPropertyChanged(new PropertyChangedEventArgs("WindIceWindSpeed"));
        }
    }

    /// <summary>
    /// Starts inside the 0 to 100 range; because initializers skip the setter, the default is never
    /// checked.
    /// </summary>
    private double _windOnlyWindSpeed=84.9798;
    // Wind Only Wind Speed
    public double WindOnlyWindSpeed
    {
        get { return _windOnlyWindSpeed; }
        set
        {
            _windOnlyWindSpeed = value;
            // Same 0 to 100 inclusive range as WindIceWindSpeed.
            if ((_windOnlyWindSpeed > 100.00) || (_windOnlyWindSpeed < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Speed not in the range 0 to 100 mile per hour ");
                SetErrors("WindOnlyWindSpeed", list);
            }
                
            else
                ClearErrors("WindOnlyWindSpeed");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyWindSpeed"));
        }
    }

    // Low Temp Wind Speed
    private double _lowTempWindSpeed = 10;
    public double LowTempWindSpeed
    {
        get { return _lowTempWindSpeed; }
        set
        {
            _lowTempWindSpeed = value;
            // Same 0 to 100 inclusive range as the other wind speeds.
            if ((_lowTempWindSpeed > 100.00) || (_lowTempWindSpeed < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Speed not in the range 0 to 100 mile per hour ");
                SetErrors("LowTempWindSpeed", list);
            }
                
            else
                ClearErrors("LowTempWindSpeed");
            OnPropertyChanged(new PropertyChangedEventArgs("LowTempWindSpeed"));
        }
    }
    // High Temp Wind Speed
  
    private double _highTempWindSpeed = 10;
    public double HighTempWindSpeed
    {
        get { return _highTempWindSpeed; }
        set
        {
            _highTempWindSpeed = value;
            // Same 0 to 100 inclusive range as the other wind speeds.
            if ((_highTempWindSpeed > 100.00) || (_highTempWindSpeed < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Speed not in the range 0 to 100 mile per hour ");
                SetErrors("HighTempWindSpeed", list);
            }
                
            else
                ClearErrors("HighTempWindSpeed");
            OnPropertyChanged(new PropertyChangedEventArgs("HighTempWindSpeed"));
        }
    }
    //Install Wind Speed
    private double _installWindSpeed = 0;
    public double InstallWindSpeed
    {
        get { return _installWindSpeed; }
        set
        {
            _installWindSpeed = value;
            // Same 0 to 100 inclusive range as the other wind speeds; the default zero passes.
            if ((_installWindSpeed > 100.00) || (_installWindSpeed < 0.00))
            {
                List<string> list = new List<string>();
                list.Add("Wind Speed not in the range 0 to 100 mile per hour ");
                SetErrors("InstallWindSpeed", list);
            }
                
            else
                ClearErrors("InstallWindSpeed");
            OnPropertyChanged(new PropertyChangedEventArgs("InstallWindSpeed"));
        }
    }
    // Install - Temperature
    private double _installT=21.1;
    public double InstallT
    {
        get { return _installT; }
        set
        {
            _installT = value;
            // Accepts -30 through 100 inclusive; for example -30 clears the error and -30.5
            // records it.
            if ((_installT> 100.00) || (_installT < -30))
            {
                List<string> list = new List<string>();
                list.Add("Install Temperature in the range -30.0 to 100 C ");
                SetErrors("InstallT", list);
            }
                
            else
                ClearErrors("InstallT");
            OnPropertyChanged(new PropertyChangedEventArgs("InstallT"));
        }
    }

    private double _highTemprT=90;
    public double HighTemprT
    {
        get { return _highTemprT; }
        set
        {
            _highTemprT = value;
            // Only values above 1000 are flagged; any lower value, however negative, clears the
            // error, so this setter enforces no lower bound.
            if (_highTemprT> 1000)
            {
                List<string> list = new List<string>();
                list.Add(" Temperature must be less tah e -30.0 to 1000 C ");
                SetErrors("HighTemprT", list);
            }
            else
                ClearErrors("HighTemprT");
            OnPropertyChanged(new PropertyChangedEventArgs("HighTemprT"));
        }
    }
   
     private double _lowTemprT=-20;
    public double LowTemprT
    {
        get { return _lowTemprT; }
        set
        {
            _lowTemprT = value;
            // Only an upper bound of 1000 is checked, as in HighTemprT, so any negative value
            // passes.
            if (_lowTemprT > 1000)
            {
                List<string> list = new List<string>();
                list.Add(" Temperature must be less tah e -30.0 to 1000 C ");
                SetErrors("LowTemprT", list);
            }
            else
                ClearErrors("LowTemprT");
            OnPropertyChanged(new PropertyChangedEventArgs("LowTemprT"));
        }
    }

    private double _windOnlyT=10;
    public double WindOnlyT
    {
        get { return _windOnlyT; }
        set
        {
            _windOnlyT = value;
            // Only values above 1000 fail, as in the other temperature setters after InstallT.
            if (_windOnlyT > 1000)
            {
                List<string> list = new List<string>();
                list.Add(" Temperature must be less tah e -30.0 to 1000 C ");
                SetErrors("WindOnlyT", list);
            }
            else
                ClearErrors("WindOnlyT");
            OnPropertyChanged(new PropertyChangedEventArgs("WindOnlyT"));
        }
    }

    private double _windIceT=-5;
    public double WindIceT
    {
        get { return _windIceT; }
        set
        {
            _windIceT = value;
            // Only values above 1000 fail; the default of -5 passes because no lower bound is
            // checked.
            if (_windIceT > 1000)
            {
                List<string> list = new List<string>();
                list.Add(" Temperature must be less tah e -30.0 to 1000 C ");
                SetErrors("WindIceT", list);
            }
            else
                ClearErrors("WindIceT");
            OnPropertyChanged(new PropertyChangedEventArgs("WindIceT"));
        }
    }
}
}
