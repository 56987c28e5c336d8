/*
 * Keeps a fraction of rated strength and the matching level-span sag in step: editing either box
 * recomputes tension and rewrites the other box, and a flag stops the two handlers from triggering
 * each other.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace SagCalcOneInstalation
{
    /// <summary>
    /// Tension and level-span sag (parabola, w·S²/8T) for a fraction of the conductor's rated
    /// strength, or the fraction that gives a sag typed in.
    /// </summary>
    public partial class WindowRTSCalc : Window
    {
        private readonly double unitWeight, span, uts;
        /// <summary>
        /// True only while one handler writes the other box, so that box's TextChanged returns at
        /// once.
        /// </summary>
        private bool updating;

        public WindowRTSCalc(double unitWeight, double span, double uts, double RTS)
        {
            InitializeComponent();
            this.unitWeight = unitWeight;
            this.span = span;
            this.uts = uts;
            SpanLbl.Content = span.ToString();
            UnitWeightLbl.Content = unitWeight.ToString();
            // Assigned after the fields so that the TextChanged event it raises computes tension
            // and sag from values already set.
            RTSTxtBox.Text = RTS.ToString();
        }

        private void RTSTxtBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            double rts;
            if (updating || !double.TryParse(RTSTxtBox.Text, out rts) || rts <= 0) return;
            double tension = rts * uts;
            TensionLbl.Content = Math.Round(tension, 0).ToString();
            updating = true;
            // Example: weight 1, span 400, fraction 0.2 and strength 10000 give tension 2000 and
            // sag 1·400²/(8·2000) = 10.
            SagTxtBox.Text = Math.Round(unitWeight * span * span / (8 * tension), 2).ToString();
            updating = false;
        }

        private void SagTxtBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            double sag;
            if (updating || !double.TryParse(SagTxtBox.Text, out sag) || sag <= 0) return;
            double tension = unitWeight * span * span / (8 * sag);
            TensionLbl.Content = Math.Round(tension, 0).ToString();
            updating = true;
            // Inverse of the sag formula: sag 10 with the same weight and span gives tension 2000,
            // so the fraction is 0.2.
            RTSTxtBox.Text = Math.Round(tension / uts, 4).ToString();
            updating = false;
        }
    }
}
