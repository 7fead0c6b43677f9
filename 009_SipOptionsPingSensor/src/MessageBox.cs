namespace SipOptionsPingSensor
{
    /// <summary>
    /// Shows a text in a Windows Forms message box with an OK button.
    /// </summary>
    class MessageBox
    {
        public static void ShowBox(string message, string title)
        {
            System.Windows.Forms.MessageBox.Show(message, title);
        }
    }
}
