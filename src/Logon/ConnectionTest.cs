using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Drawing;
using System.Linq;
using Solrato.X100.DatabaseInterface.DataAccessLayer;

namespace Logon
{
    /// <summary>
    /// Modal sign-in dialog. It returns DialogResult.Yes when the logon check succeeds and No when
    /// it fails. Cancel closes it without setting a result.
    /// </summary>
    public class ConnectionTest : Form
    {
        string _selectedConnection;
        string _databaseName;
        string _serverName;
        private Button _defaultColorConnectionButton;
        /// <summary>
        /// Set only by activateButtons; TestConnectionButton_Paint reads it to choose between
        /// normal drawing and drawing its own text for the disabled button.
        /// </summary>
        private bool _isEnabled;
        private IContainer components = null;
        private Label userNameLabel;
        private Label passwordHeaderLabel;
        private TextBox passwordTextBox;
        private Button testConnectionButton;
        private TextBox nameTextBox;
        private Button cancelButton;
        private Label domainHeaderLabel;
        private Label credatialsHeaderLabel;
        private Label databaseNameLabel;
        private Label domainLabel;
        private ToolTip _ToolTip = new ToolTip();
        
        public ConnectionTest(string selectedConnection, string databaseName, string serverName)
        {
            // This must run first, because InitializeUIComponents reads and writes the controls it
            // creates.
            InitializeComponent();
            InitializeUIComponents();
            _selectedConnection = selectedConnection;
            // The database name is kept for ConnectionString and the logon call, and is also shown
            // in the header label.
            _databaseName = databaseNameLabel.Text = databaseName;
            _serverName = serverName;
        }

        public string ConnectionString
        {
            get
            {

                // An empty or null database name leaves out Initial Catalog, so the server picks
                // the default database.
                string databaseName = (string.IsNullOrEmpty(_databaseName) ? "" : "Initial Catalog=" + _databaseName + ";");
                // Integrated Security makes this connection use the Windows identity of the
                // running process, not the typed credentials.
                string connectionString = "Data Source=" + _serverName + ";" + databaseName + "Integrated Security=true;MultipleActiveResultSets=True;Encrypt=True;TrustServerCertificate=False;";
               return connectionString;
            }
        }

        /// <summary>
        /// Initialize all UI components: Textboxes, text and buttons.
        /// </summary>
        private void InitializeUIComponents()
        {
            // A stored name that is null or empty falls back to the Windows user name of the
            // running process, which has no domain part.
            var lastLogonUserName = string.IsNullOrEmpty(Convert.ToString(Properties.Settings.Default["UserName"])) ? Environment.UserName : Properties.Settings.Default["UserName"].ToString();

            domainLabel.Text = (lastLogonUserName.Contains('\\')) ? lastLogonUserName.Substring(0, lastLogonUserName.IndexOf('\\')) : Environment.UserDomainName;
            // When the text changes, this also raises nameTextBox_TextChanged, which recomputes
            // the domain label and calls activateButtons.
            nameTextBox.Text = lastLogonUserName;
            domainLabel.Text = (lastLogonUserName.Contains('\\')) ? lastLogonUserName.Substring(0, lastLogonUserName.IndexOf('\\')) : Environment.UserDomainName;

            // The password box is still empty here, so this leaves Connect disabled.
            activateButtons();

            // "this.testConnectionButton" will become temporarily disabled and I want to have the default color!
            _defaultColorConnectionButton = this.testConnectionButton;

            passwordTextBox.KeyDown += OnKeyDownHandler;
        }

        /// <summary>
        /// Test connection to database using login credentials.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void testConnectionButton_Click(object sender, EventArgs e)
        {
            string selectedConnection = _selectedConnection;

            ConnectionStringHandler.AssignSelectedConnectionName(selectedConnection);

            string text = nameTextBox.Text;
            string userDomain = (!text.Contains('\\')) ? Environment.UserDomainName : text.Substring(0, text.IndexOf('\\'));
            string userName = (!text.Contains('\\')) ? text : text.Substring(text.IndexOf('\\') + 1);          

            var logonSuccessfull = LogonHandler.TryToVerifyLogon(userDomain, userName, passwordTextBox.Text, selectedConnection, _serverName, _databaseName, ConnectionString);

            if (!userName.Contains('\\'))
            {
                text = userDomain + '\\' + userName;
            }

            // The name is saved whether or not the logon succeeded, and InitializeUIComponents
            // uses it to prefill the box the next time the dialog opens.
            Properties.Settings.Default.UserName = text;       
            Properties.Settings.Default.Save();
            
            // Closing here hands the result back to the caller.
            this.DialogResult = logonSuccessfull ? DialogResult.Yes : DialogResult.No;
            this.Close();
        }

        /// <summary>
        /// Update domain label and activate buttons
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void nameTextBox_TextChanged(object sender, EventArgs e)
        {
            var name = nameTextBox.Text;

            // Keeps the domain label in step with what is typed, using the same
            // before-the-first-backslash rule as the logon split.
            domainLabel.Text = (name.Contains('\\')) ? name.Substring(0, name.IndexOf('\\')) : Environment.UserDomainName;
            
            activateButtons();
        }

        // Activates testButton if name and password has data
        private void passwordTextBox_TextChanged(object sender, EventArgs e)
        {
            activateButtons();
        }

        private void activateButtons()
        {
            var name = nameTextBox.Text;
            string tempDomainName = (name.Contains('\\')) ? name.Substring(0, name.IndexOf('\\')) : Environment.UserDomainName;

            if ((name.Contains('\\') ? name.Substring(name.IndexOf('\\') + 1) : name).Length > 0 && tempDomainName.Length > 0 && this.passwordTextBox.Text.Length > 0)
            {
                this.testConnectionButton.Enabled = true;
                this.testConnectionButton.ForeColor = Color.Black;
                this.testConnectionButton.BackColor = Color.White;
                _isEnabled = true;
            }
            else
            {
                this.testConnectionButton.Enabled = false;
                this.testConnectionButton.ForeColor = Color.LightGray;
                this.testConnectionButton.BackColor = Color.WhiteSmoke;
                _isEnabled = false;
            }
        }

        // Because the button will become disabled, I need to use the "Paint" event to color the text correctly.
        private void TestConnectionButton_Paint(object sender, PaintEventArgs e)
        {
            // A disabled button would draw its text in the system grey. This branch draws it in
            // the colors set by activateButtons instead.
            if (_isEnabled)
            {
                this.testConnectionButton = _defaultColorConnectionButton;
                // Dark grey text replaces the black set by activateButtons whenever the enabled
                // button paints.
                this.testConnectionButton.ForeColor = Color.FromArgb(64, 64, 64);
                base.OnPaint(e);
            }
            else
            {
                var btn = (Button)sender;
                var flags = TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak;
                // The text is centered in the clip rectangle, using the LightGray and WhiteSmoke
                // colors that activateButtons set for the disabled state.
                TextRenderer.DrawText(e.Graphics, btn.Text, btn.Font, e.ClipRectangle, btn.ForeColor, btn.BackColor, flags);
            }
        }

        /// <summary>
        /// Handles return/enter key press
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnKeyDownHandler(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                // PerformClick does nothing while the button is disabled, so Enter has no effect
                // until all fields are filled.
                testConnectionButton.PerformClick();
            }
        }

        /// <summary>
        /// Closes form.
        /// </summary>
        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Displays info about how to change trusted domain message when mouse hovers domain label.
        /// </summary>
        private void domainLabel_MouseHover(object sender, EventArgs e)
        {
            // The domain label cannot be edited, so the tooltip points the user to the name box
            // for changing the domain.
            _ToolTip.Show("To change current domain, type DOMAIN\\USER", domainLabel);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and lays out the controls and wires their events. ControlBox is off, so the
        /// title bar shows no close button, and the tab order runs name, password, Connect, Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            this.userNameLabel = new Label();
            this.passwordHeaderLabel = new Label();
            this.passwordTextBox = new TextBox();
            this.testConnectionButton = new Button();
            this.nameTextBox = new TextBox();
            this.cancelButton = new Button();
            this.domainHeaderLabel = new Label();
            this.credatialsHeaderLabel = new Label();
            this.databaseNameLabel = new Label();
            this.domainLabel = new Label();
            this.SuspendLayout();
            // 
            // userNameLabel
            // 
            this.userNameLabel.AutoSize = true;
            this.userNameLabel.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.userNameLabel.ForeColor = Color.FromArgb(64, 64, 64);
            this.userNameLabel.Location = new Point(23, 110);
            this.userNameLabel.Name = "userNameLabel";
            this.userNameLabel.Size = new Size(41, 15);
            this.userNameLabel.TabIndex = 0;
            this.userNameLabel.Text = "Name";
            // 
            // passwordHeaderLabel
            // 
            this.passwordHeaderLabel.AutoSize = true;
            this.passwordHeaderLabel.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.passwordHeaderLabel.ForeColor = Color.FromArgb(64, 64, 64);
            this.passwordHeaderLabel.Location = new Point(23, 198);
            this.passwordHeaderLabel.Name = "passwordHeaderLabel";
            this.passwordHeaderLabel.Size = new Size(63, 15);
            this.passwordHeaderLabel.TabIndex = 1;
            this.passwordHeaderLabel.Text = "Password";
            // 
            // passwordTextBox
            // 
            this.passwordTextBox.Font = new Font("Arial", 10F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.passwordTextBox.Location = new Point(26, 214);
            this.passwordTextBox.Name = "passwordTextBox";
            this.passwordTextBox.PasswordChar = '*';
            this.passwordTextBox.Size = new Size(397, 23);
            this.passwordTextBox.TabIndex = 3;
            this.passwordTextBox.TextChanged += new EventHandler(this.passwordTextBox_TextChanged);
            // 
            // testConnectionButton
            // 
            this.testConnectionButton.FlatStyle = FlatStyle.Flat;
            this.testConnectionButton.Font = new Font("Arial", 10F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.testConnectionButton.ForeColor = Color.FromArgb(64, 64, 64);
            this.testConnectionButton.Location = new Point(26, 286);
            this.testConnectionButton.Name = "testConnectionButton";
            this.testConnectionButton.Size = new Size(84, 27);
            this.testConnectionButton.TabIndex = 4;
            this.testConnectionButton.Text = "Connect";
            this.testConnectionButton.UseVisualStyleBackColor = true;
            this.testConnectionButton.Click += new EventHandler(this.testConnectionButton_Click);
            this.testConnectionButton.Paint += new PaintEventHandler(this.TestConnectionButton_Paint);
            // 
            // nameTextBox
            // 
            this.nameTextBox.Font = new Font("Arial", 10F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.nameTextBox.Location = new Point(26, 126);
            this.nameTextBox.Name = "nameTextBox";
            this.nameTextBox.Size = new Size(397, 23);
            this.nameTextBox.TabIndex = 2;
            this.nameTextBox.TextChanged += new EventHandler(this.nameTextBox_TextChanged);
            // 
            // cancelButton
            // 
            this.cancelButton.FlatStyle = FlatStyle.Flat;
            this.cancelButton.Font = new Font("Arial", 10F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.cancelButton.ForeColor = Color.FromArgb(64, 64, 64);
            this.cancelButton.Location = new Point(124, 286);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(84, 27);
            this.cancelButton.TabIndex = 5;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            // 
            // domainHeaderLabel
            // 
            this.domainHeaderLabel.AutoSize = true;
            this.domainHeaderLabel.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.domainHeaderLabel.ForeColor = Color.FromArgb(64, 64, 64);
            this.domainHeaderLabel.Location = new Point(23, 165);
            this.domainHeaderLabel.Name = "domainHeaderLabel";
            this.domainHeaderLabel.Size = new Size(57, 15);
            this.domainHeaderLabel.TabIndex = 7;
            this.domainHeaderLabel.Text = "Domain: ";
            // 
            // credatialsHeaderLabel
            // 
            this.credatialsHeaderLabel.AutoSize = true;
            this.credatialsHeaderLabel.Font = new Font("Arial", 14F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.credatialsHeaderLabel.ForeColor = Color.FromArgb(64, 64, 64);
            this.credatialsHeaderLabel.Location = new Point(22, 35);
            this.credatialsHeaderLabel.Name = "credatialsHeaderLabel";
            this.credatialsHeaderLabel.Size = new Size(190, 22);
            this.credatialsHeaderLabel.TabIndex = 9;
            this.credatialsHeaderLabel.Text = "Enter credentials for: ";
            // 
            // databaseNameLabel
            // 
            this.databaseNameLabel.AutoSize = true;
            this.databaseNameLabel.Font = new Font("Arial", 14F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.databaseNameLabel.ForeColor = Color.Black;
            this.databaseNameLabel.Location = new Point(22, 57);
            this.databaseNameLabel.Name = "databaseNameLabel";
            this.databaseNameLabel.Size = new Size(91, 22);
            this.databaseNameLabel.TabIndex = 10;
            this.databaseNameLabel.Text = "Database";
            // 
            // domainLabel
            // 
            this.domainLabel.AutoSize = true;
            this.domainLabel.BackColor = Color.White;
            this.domainLabel.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.domainLabel.ForeColor = Color.FromArgb(64, 64, 64);
            this.domainLabel.Location = new Point(78, 165);
            this.domainLabel.Name = "domainLabel";
            this.domainLabel.Size = new Size(44, 15);
            this.domainLabel.TabIndex = 11;
            this.domainLabel.Text = "default";
            this.domainLabel.MouseHover += new EventHandler(this.domainLabel_MouseHover);
            // 
            // ConnectionTest
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.White;
            this.ClientSize = new Size(451, 339);
            this.ControlBox = false;
            this.Controls.Add(this.domainLabel);
            this.Controls.Add(this.databaseNameLabel);
            this.Controls.Add(this.credatialsHeaderLabel);
            this.Controls.Add(this.domainHeaderLabel);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.nameTextBox);
            this.Controls.Add(this.testConnectionButton);
            this.Controls.Add(this.passwordTextBox);
            this.Controls.Add(this.passwordHeaderLabel);
            this.Controls.Add(this.userNameLabel);
            this.Name = "ConnectionTest";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
