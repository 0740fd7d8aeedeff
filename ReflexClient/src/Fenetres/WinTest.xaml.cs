/*
 * Rewrites the dates of the cube document to a fixed 2015 to 2020 range, but only on a demo cube
 * base and after the user confirms with OK. It then shows either a success message or the
 * document's own error text. The second button's handler is empty.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using System;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Fenetres
{
    public partial class WinTest : WindowBase
    {
        private claBag m_oBag;
        private int anneeDebut;
        private int anneeFin;

        public WinTest(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            m_oBag = p_oBag;

            // Binding expressions in the XAML resolve against this window's own members.
            this.DataContext = this;
        }

        private void BtnTest2_Click(object sender, RoutedEventArgs e)
        {

        }

        // Mise à jour des dates du cube courant
        private void BtnDatesCube_Click(object sender, RoutedEventArgs e)
        {
            // On any other base, this handler shows a message and changes nothing.
            if (_oBaseCliente.Base_DEMO_CUBE == false)
            {
                MessageBox.Show(ClaCode_Erreurs.CL1115_ClassArray[2]);
                return;
            }
            // Any answer other than OK, including closing the box, cancels before the document is
            // touched.
            if (MessageBox.Show(ClaCode_Erreurs.C572_ClassArray[13] + Environment.NewLine + ClaCode_Erreurs.MCube_ClassArray[1], "", System.Windows.MessageBoxButton.OKCancel) != MessageBoxResult.OK)
            {
                return;
            }
            anneeDebut = 2015;
            anneeFin = 2020;

            claAppXmldoc oxDoc = new claAppXmldoc(m_oBag, eDomaineDoc.cube, 0);

            if (oxDoc.Changer_Date_Document_Cube(anneeDebut, anneeFin))
            {
                MessageBox.Show(ClaCode_Erreurs.UpgradeIwcoResult_ClassArray[1]);
            }
            else
            {
                // On failure, the text shown is whatever ErrorMsg the document object holds.
                MessageBox.Show(oxDoc.ErrorMsg);
            }

        }
    }
}
