/*
 * Modal text prompt. The constructor fills the question, title, error text and default answer.
 * Once the content is rendered, the whole answer is selected so that typing replaces the default.
 * OK ends the dialog with a true result, and callers then read Answer.
 */
using System.Windows;

namespace ReflexClient.Fenetres {
    public partial class WinDialogInput : WindowBase {
        // -------------------------------------
        // Constructeurs
        // -------------------------------------
        public WinDialogInput(string p_question, string p_title, string p_errorMsg, string p_defaultAnswer = "") {
            InitializeComponent();

            lbl_Question.Content = p_question;
            Title = p_title;
            lbl_ErrorMsg.Text = p_errorMsg;
            txt_Answer.Text = p_defaultAnswer;
        }

        // -------------------------------------
        // Events
        // -------------------------------------
        private void btn_OK_Click(object sender, RoutedEventArgs e) {
            // In WPF this closes a window opened with ShowDialog.
            DialogResult = true;
        }
        private void BaseWindow_ContentRendered(object sender, System.EventArgs e) {
            txt_Answer.SelectAll();
        }
        // -------------------------------------
        // Properties
        // -------------------------------------
        public string Answer { get { return txt_Answer.Text; } }
    }
}
