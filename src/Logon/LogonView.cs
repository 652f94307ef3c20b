/*
 * Runs a logon form that takes a domain-qualified user name, a password and a named database
 * connection, then hands them to LogonHandler to verify and to start a target executable. The
 * constructor picks that executable either from the first command-line argument or by probing the
 * assembly's folder, and it stops early with a message when neither gives a known file. Two panels
 * share the form: the login panel, and a connection panel where aliases, server names and database
 * names read from a connections config file are edited, tested, saved or removed.
 * _allConnectionSettings and _selectedIndex tie the two combo boxes and the edit text boxes
 * together, so each handler keeps both combo boxes on the same index. The ConnectionDetailsChanged
 * setter re-evaluates button states and the test-result label when the edit fields change, but
 * only once construction has set _initilized.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Linq;
using Solrato.X100.DatabaseInterface.DataAccessLayer;
using Logon.Properties;
using System.IO;
using System.Diagnostics;

namespace Logon
{
	public partial class LogonView : Form
	{
		/// <summary>
		/// Cached copy of the entries in the connections config file. Indexes taken from either
		/// combo box are used on it directly, so its order must match the combo box items.
		/// </summary>
		private DatabaseConnectionSettings[] _allConnectionSettings;
		/// <summary>
		/// Index shared by both combo boxes and _allConnectionSettings. The selection handlers,
		/// save and remove all set it.
		/// </summary>
		private int _selectedIndex;
		/// <summary>
		/// These hold the designer-created button references so that the paint handler can set the
		/// button fields back to them.
		/// </summary>
		private Button _defaultConnectButton;
		private Button _defaultSaveButton;
		private Button _defaultClearButton;
		private Button _defaultLoginButton;
		private Button _defaultRemoveButton;
		/// <summary>
		/// Stays false during construction, so the text changes caused by filling the edit boxes do
		/// not run ButtonsHandling before the form is set up.
		/// </summary>
		private bool _initilized;
		/// <summary>
		/// Result of the last connection test. It is null until a test popup has closed, and it
		/// only counts while its alias, server and database still match the text boxes.
		/// </summary>
		private ConnectionTestResult _actualConnectionResult;

		private Color _alertHighColor = ColorTranslator.FromHtml("#FFB6001A");
		private Color _alertSuccessColor = ColorTranslator.FromHtml("#FF60BD0F");
		private Color _priorityButtonBackgroundColor = ColorTranslator.FromHtml("#FF258BFF");

		/// <summary>
		/// True while the login panel is shown. help_Click uses it to choose which help page to
		/// open.
		/// </summary>
		private bool _loginMode = true;
		private ToolTip _ToolTip = new ToolTip();
		/// <summary>
		/// Full path of the program to start after a successful logon. The version label is also
		/// read from this file.
		/// </summary>
		private string _pathToExecutable = "";

		public LogonView()
		{
			InitializeComponent();
			// User fields are filled first. InitializeForm then needs both _allConnectionSettings
			// and a filled _databaseComboBox, so the next two steps must come before it.
			InitializeFromStoredDetails();
			_allConnectionSettings = new ConnectionsConfigFileHandler(ConnectionStringHandler.GetFilePathFor("connections.config")).AllSettings.ToArray();
			InitializeDatabaseComboBox();
			InitializeForm();
			// Setting the flag before resetting ConnectionDetailsChanged makes the setter run
			// ButtonsHandling and SetConnectionTestResultColor once, which gives the connection
			// panel its starting button state.
			_initilized = true;
			ConnectionDetailsChanged = false;
			// Element 0 is the current program, so a length above one means a target file name was
			// passed.
			var args = Environment.GetCommandLineArgs();
            string applictionPath = "";
            string controlPath = "";

			if (args.Length > 1)    // if exe name included
			{
                applictionPath = args[1];
                var baseDir = Environment.CurrentDirectory;              
                // A relative name is resolved against the working directory. Path.Combine returns
                // the argument unchanged if it is already rooted.
                _pathToExecutable = Path.Combine(baseDir, applictionPath);

				var resources = new ComponentResourceManager(typeof(LogonView));

                // The comparison lower-cases the argument and matches only two bare file names. An
                // argument that includes folders falls through to the error branch.
                if (applictionPath.ToLower().Equals("solrato.x100.control.exe"))
                {
                    productHeaderLabel.Text = "Solrato™ X100 Control Software";
                    this.Icon = ((System.Drawing.Icon)(resources.GetObject("Control.Icon")));
                }
                else if (applictionPath.ToLower().Equals("solrato.x100.evaluation.exe"))
                {
                    productHeaderLabel.Text = "Solrato™ X100 Evaluation Software";
                    this.Icon = ((System.Drawing.Icon)(resources.GetObject("Evaluation.Icon")));
                }
                else 
                {
                    MessageBox.Show("Failed to start Solrato X100 software. The executable file was not found.");
                    Close(); 
                    // Returning here skips the version lookup, which needs a valid
                    // _pathToExecutable.
                    return;                  
                }
			}
			else  //determines which Solrato X100 product(Control or evaluation) is installed and set the view accordingly
			{
                // Probes the folder of this assembly, not the working directory. When both files
                // exist, the first one checked wins.
                var path = Path.GetDirectoryName(GetType().Assembly.Location);
                controlPath = Path.Combine(path, "Solrato.X100.Control.exe");
                var evaluationPath = Path.Combine(path, "Solrato.X100.Evaluation.exe");

                if (File.Exists(controlPath))
                {
                    productHeaderLabel.Text = "Solrato™ X100 Control Software";                    
                    _pathToExecutable = controlPath;
                }
                else if(File.Exists(evaluationPath))
                {
                    productHeaderLabel.Text = "Solrato™ X100 Evaluation Software";
                    _pathToExecutable = evaluationPath;
                }
                else
                {
                    MessageBox.Show("Failed to start Solrato X100 software. The executable file was not found.");
                    Close();  
                    return;                  
                }
			}

            // Only reached when one of the branches above set _pathToExecutable.
            versionNumberLabel.Text = LogonHandler.ApplicationToOpenVersion(_pathToExecutable).ToString();

		}

		#region Initialization

		private bool _connectionDetailsChanged = false;
		/// <summary>
		/// True once an edit text box has changed since an entry was last loaded. Connect, Clear
		/// and Remove need it to be false, while Save takes it into account when deciding whether
		/// to enable itself.
		/// </summary>
		private bool ConnectionDetailsChanged
		{
			set
			{
				_connectionDetailsChanged = value;
				if (_initilized)
				{
					ButtonsHandling();
					SetConnectionTestResultColor();
				}

			}
			get
			{
				return _connectionDetailsChanged;
			}

		}

		private void InitializeFromStoredDetails()
		{
			string fullUserName = string.IsNullOrEmpty(Convert.ToString(Settings.Default["UserName"])) ? Environment.UserName : Settings.Default["UserName"].ToString();
			string userDomain = fullUserName.Contains('\\') ? fullUserName.Substring(0, fullUserName.IndexOf('\\')) : (string.IsNullOrEmpty(Convert.ToString(Settings.Default["DomainName"])) ? Environment.UserDomainName : Settings.Default["DomainName"].ToString());
			var fullyQualifiedUserName = fullUserName.Contains('\\') ? fullUserName : userDomain + "\\" + fullUserName;
			// The label falls back to Environment.UserDomainName, not to the stored DomainName,
			// when the user name has no backslash.
			_domainLabel.Text = fullUserName.Contains('\\') ? fullUserName.Substring(0, fullUserName.IndexOf('\\')) : Environment.UserDomainName;
			_userTextBox.Text = fullyQualifiedUserName;                       
		}

		/// <summary>
		/// Fills both combo boxes from the same name array so their indexes line up. It selects the
		/// last-used connection, or index 0 when that name is not found.
		/// </summary>
		private void InitializeDatabaseComboBox()
		{
			var connectionNames = ConnectionStringHandler.GetConnectionNames().ToArray();
			int selectedIndex = Array.IndexOf(connectionNames, LogonHandler.GetSelectedConnectionName());
			_databaseComboBox.Items.AddRange(connectionNames.Select(s => (object)s).ToArray());
			_databaseComboBox.SelectedIndex = selectedIndex > -1 ? selectedIndex: 0;
			_editDatabaseComboBox.Items.AddRange(connectionNames.Select(s => (object)s).ToArray());
			_editDatabaseComboBox.SelectedIndex = (selectedIndex > -1) ? selectedIndex : 0;
		}

		private void InitializeForm()
		{
			var connectionNames = ConnectionStringHandler.GetConnectionNames();
			// Looks the selected name up by position in GetConnectionNames and uses that index on
			// _allConnectionSettings, which assumes both lists come in the same order.
			var selectedConnection = (string)_databaseComboBox.Items[_databaseComboBox.SelectedIndex];
			int seletecedConnectionIndex = Array.IndexOf(connectionNames.ToArray(), selectedConnection);
			aliasTextBox.Text = _allConnectionSettings[seletecedConnectionIndex].Alias;
			serverNameTextBox.Text = _allConnectionSettings[seletecedConnectionIndex].ServerName;
			databaseIdTextBox.Text = _allConnectionSettings[seletecedConnectionIndex].DatabaseName;

            backButton.BackColor = _priorityButtonBackgroundColor;
			
			//Register Login view event handler
			_passwordTextBox.KeyDown += OnKeyDownHandler;

			panelLogin.Show();
			panelConnection.Hide();
			// The original references are stored for TestConnectButton_Paint.
			_defaultClearButton = clearButton;
			_defaultConnectButton = connectButton;
			_defaultSaveButton = saveButton;
			_defaultLoginButton = loginButton;
			_defaultRemoveButton = removeButton;
			// The login button stays disabled until user name, domain and password are all
			// non-empty.
			this.ActivateButtonsLogin(loginButton);
		}
        #endregion Initialization

		#region Event Handlers
		private void loginButton_Click(object sender, EventArgs e)
		{
			var selectedConnection = (string)_databaseComboBox.Items[_databaseComboBox.SelectedIndex];
			string selectedDatabase = selectedConnection;
			ConnectionStringHandler.AssignSelectedConnectionName(selectedDatabase);
			string fullUserName = _userTextBox.Text;
			string userDomain = fullUserName.Contains('\\') ? fullUserName.Substring(0, fullUserName.IndexOf('\\')) : Environment.UserDomainName;
			string userName = fullUserName.Contains('\\') ? fullUserName.Substring(fullUserName.IndexOf('\\') + 1) : fullUserName;
			if (LogonHandler.TryToVerifyLogonAndStartApplication(userDomain, userName, _passwordTextBox.Text, selectedDatabase, _pathToExecutable))
			{
				StoreCredentials(fullUserName, userDomain, userName);
				Close();
			}
		}

		private void editButton_Click(object sender, EventArgs e)
		{
			panelLogin.Hide();
			panelConnection.Show();
			// Loads the edit fields from the current edit-combo selection and resets the changed
			// flag, so the buttons start from the unchanged state.
			UpdateDataBaseConnectionValues();
			_loginMode = false;
		}

		private void cancelButton_Click(object sender, EventArgs e)
		{
			this.Hide();
			Close();
		}

		private void _databaseComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Both combo boxes must already be filled, and the inequality check skips the work
			// when the other handler has already aligned the indexes.
			if (_editDatabaseComboBox.SelectedIndex != _databaseComboBox.SelectedIndex && _editDatabaseComboBox.Items.Count > 0 && _databaseComboBox.Items.Count > 0)
			{
				_selectedIndex = (_databaseComboBox.SelectedIndex < 0) ? 0 : _databaseComboBox.SelectedIndex;
				_editDatabaseComboBox.SelectedIndex = (_selectedIndex > -1) ? _selectedIndex : 0;
				UpdateLogonViewTextAndComboboxes(_selectedIndex);
			}
		}

		private void OnKeyDownHandler(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				// Pressing Enter in the password box acts like clicking Log in.
				loginButton.PerformClick();
			}
		}

        private void help_Click(object sender, EventArgs e)
        {
			var helpPage = "login";
			if(!_loginMode)
			{
				helpPage = "databaseConnection";
			}
            // Help pages are looked up in a Help folder under the current working directory, not
            // under the executable's folder.
            Process.Start(Path.Combine(Environment.CurrentDirectory, "Help", helpPage + ".htm"));
        }
	
		private void backButton_Click(object sender, EventArgs e)
		{
			panelLogin.Show();
			_loginMode = true;
			panelConnection.Hide();
			MimeraLogo.Show();
			// Checks the label text set by SetConnectionTestResultColor. After a successful test,
			// the user fields are refilled from stored settings.
			if (ConnectionTestResultLabel.Text.Contains("Successful"))
            {
				InitializeFromStoredDetails();
			}
		
			BringToFront();
		}

		private void _editDatabaseComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			// A new selection reloads the edit boxes. The result label is refreshed because the
			// stored test result may now match, or no longer match, the shown entry.
			UpdateDataBaseConnectionValues();
			SetConnectionTestResultColor();
		}

		private void saveButton_Click(object sender, EventArgs e)
		{
			// The file is read again before the entry is built, so provider and authentication
			// type come from its current contents instead of the cache.
			var handler = new ConnectionsConfigFileHandler(ConnectionStringHandler.GetFilePathFor("connections.config"));

			DatabaseConnectionSettings settingstoStore = null;

			// This is measured on the cache before the cache is replaced on the next line.
			bool emptyList = (_allConnectionSettings.Count() == 0);
			
			// Update the local copy of list with any newly added property
			_allConnectionSettings = handler.AllSettings.ToArray();
			if (!emptyList)
			{
				settingstoStore = new DatabaseConnectionSettings(aliasTextBox.Text, serverNameTextBox.Text, databaseIdTextBox.Text,
																 _allConnectionSettings[_selectedIndex].ProviderName,
																 _allConnectionSettings[_selectedIndex].AuthenticationType);
			}
			else
			{
				// This branch reuses the first entry of the freshly read file. If the file has no
				// entries either, a new entry takes the defaults that a new alias is tested with.
				settingstoStore = _allConnectionSettings.FirstOrDefault() ??
								  new DatabaseConnectionSettings(aliasTextBox.Text, serverNameTextBox.Text, databaseIdTextBox.Text,
																 DatabaseConnectionSettings.SqlClientProvider, DatabaseAuthenticationType.WindowsAuthentication);
				settingstoStore.Alias = aliasTextBox.Text;
				settingstoStore.ServerName = serverNameTextBox.Text;
				settingstoStore.DatabaseName = databaseIdTextBox.Text;
			}
			
			// After the write, the file is read again so that the cache, and the alias list built
			// from it, reflect what was stored.
			handler.AddOrUpdate(settingstoStore);
			
			// Update the local copy of list with any newly added property
			_allConnectionSettings = new ConnectionsConfigFileHandler(ConnectionStringHandler.GetFilePathFor("connections.config")).AllSettings.ToArray(); ;
			
			var aliases = _allConnectionSettings.Select(s => s.Alias).ToArray();
			UpdateDatabaseComboBoxes(aliases);

			// Highlight newly added entry in comboboxes
			_selectedIndex = (_editDatabaseComboBox.Items.Count - 1);
			// Setting SelectedIndex fires both SelectedIndexChanged handlers, and those reload the
			// edit boxes from the refreshed cache.
			_databaseComboBox.SelectedIndex = (_selectedIndex > -1) ? _selectedIndex : 0;
			_editDatabaseComboBox.SelectedIndex = (_selectedIndex > -1) ? _selectedIndex : 0;
	
			EnablingTextboxes();
			_editDatabaseComboBox.BackColor = System.Drawing.Color.White;
		}

		/// <summary>
		/// Removes the entry at _selectedIndex from the file by alias, then filters the cache and
		/// rebuilds both combo boxes. The edit boxes are cleared and _selectedIndex steps back by
		/// one: removing index 2 leaves 1, and index 0 stays 0. No item is selected afterwards.
		/// </summary>
		private void removeButton_Click(object sender, EventArgs e)
		{
			var handler = new ConnectionsConfigFileHandler(ConnectionStringHandler.GetFilePathFor("connections.config"));
			handler.Remove(_allConnectionSettings[_selectedIndex].Alias);

			var aliases = _allConnectionSettings.Select(str => str.Alias);

			aliases = aliases.Where(s => s != _allConnectionSettings[_selectedIndex].Alias).ToArray();
			_allConnectionSettings = _allConnectionSettings.Where(s => s.Alias != _allConnectionSettings[_selectedIndex].Alias).ToArray();
			UpdateDatabaseComboBoxes(aliases);

			// clear current selection
			_editDatabaseComboBox.Text = "";
			_databaseComboBox.Text = "";

			// clear connection details textboxes
			CleardatabaseConnectionTextBoxes();

			_selectedIndex = (_selectedIndex == 0) ? 0 : (_selectedIndex - 1);

			EnablingTextboxes();

			//Forces disable of remove button if comboBox is empty
			if (_editDatabaseComboBox.Items.Count == 0)
			{
				// With an empty list, the fields are re-enabled so that a first entry can be typed
				// in.
				aliasTextBox.Enabled = true;
				serverNameTextBox.Enabled = true;
				databaseIdTextBox.Enabled = true;
				removeButton.Enabled = false;
			}
			SetConnectionTestResultColor();
		}

		private void clearButton_Click(object sender, EventArgs e)
		{
			CleardatabaseConnectionTextBoxes();
			// Save is disabled right away. ButtonsHandling below then works out the final state
			// from the empty fields.
			saveButton.Enabled = false;
			SetConnectionTestResultColor();
			ButtonsHandling();
		}
		
		private void connectButton_Click(object sender, EventArgs e)
		{
			// The popup opens without blocking, with this form as owner. This form stays disabled
			// until the popup's FormClosing handler enables it again.
			ConnectionTest popUp = new ConnectionTest(aliasTextBox.Text, databaseIdTextBox.Text, serverNameTextBox.Text);
			ConnectionTestResultLabel.Text = "Testing connection...";
			popUp.Show(this);
			popUp.FormClosing += ConnectionTest_FormClosing;
			this.Enabled = false;
			this.BackColor = System.Drawing.Color.WhiteSmoke;
			MimeraLogo.Hide();
            HelpButton.Hide();
		}

		private void ConnectionTest_FormClosing(object sender, FormClosingEventArgs e)
		{
			// The result is fetched from LogonHandler, not from the popup. The label shows it only
			// if the fields still match what was tested.
			_actualConnectionResult = LogonHandler.GetConnectionTestResult();
			SetConnectionTestResultColor();
			this.Enabled = true;
			this.BackColor = System.Drawing.Color.White;
			MimeraLogo.Show();
            HelpButton.Show();
		}

		private void serverNameTextBox_TextChanged(object sender, EventArgs e)
		{
			// Any edit goes through the property setter, which updates the buttons and the result
			// label.
			ConnectionDetailsChanged = true;
		}

		private void _userTextBox_TextChanged(object sender, EventArgs e)
		{
			string fullUserName = _userTextBox.Text;
			// The label shows the part before the first backslash, or the machine's domain when
			// there is no backslash.
			_domainLabel.Text = (fullUserName.Contains('\\') ? fullUserName.Substring(0, fullUserName.IndexOf('\\')) : Environment.UserDomainName);
			ActivateButtonsLogin(loginButton);
		}

		private void databaseIdTextBox_TextChanged(object sender, EventArgs e)
		{
			ConnectionDetailsChanged = true;
		}

		private void aliasTextBox_TextChanged(object sender, EventArgs e)
		{
			if (_initilized && !aliasTextBox.Text.Equals(_editDatabaseComboBox.Text))
			{
				// Blanking the combo text means the alias no longer matches it, and the Save
				// condition compares the alias with this text.
				_editDatabaseComboBox.Text = "";
			}
			ConnectionDetailsChanged = true;
		}

		/// <summary>
		/// This method will prevent the colors to change when the form is on focus 
		/// for some certain buttons (see TestConnectButton_Paint)
		/// </summary>
		private void TestConnectButton_Paint(object sender, PaintEventArgs e)
		{
			// An enabled button has its field reset to the stored reference and its text set to
			// dark grey before the form's OnPaint runs. A disabled button instead has its text
			// drawn again with TextRenderer, using the button's own ForeColor and BackColor, which
			// ActivateButtonsDatabaseConnections and ActivateButtonsLogin set.
			Button senderButton = (Button)sender;
			if (senderButton.Enabled)
			{
				switch (senderButton.Name)
				{
					case "connectButton":
						connectButton = _defaultConnectButton;
						connectButton.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64);
						break;
					case "clearButton":
						clearButton = _defaultClearButton;
						clearButton.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64);
						break;
					case "saveButton":
						saveButton = _defaultSaveButton;
						saveButton.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64);
						break;
					case "loginButton":
						loginButton = _defaultLoginButton;
						loginButton.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64);
						break;
					case "removeButton":
						removeButton = _defaultRemoveButton;
						removeButton.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64);
						break;
					default:
						break;
				}
				base.OnPaint(e);
				return;
			}
			TextFormatFlags flags =
			 TextFormatFlags.HorizontalCenter
			| TextFormatFlags.VerticalCenter
			| TextFormatFlags.WordBreak;
			TextRenderer.DrawText(e.Graphics, senderButton.Text, senderButton.Font, e.ClipRectangle, senderButton.ForeColor, senderButton.BackColor, flags);
		}

		#endregion Event Handlers

		#region Private Methods

		/// <summary>
		/// Aligns both combo boxes with the edit combo's index, using 0 when nothing is selected,
		/// and then loads that entry into the edit boxes.
		/// </summary>
		private void UpdateDataBaseConnectionValues()
		{
			// update combobox if there are existing one
			if (_editDatabaseComboBox.Items.Count > 0 && _databaseComboBox.Items.Count > 0)
			{
				_selectedIndex = _editDatabaseComboBox.SelectedIndex;
				_databaseComboBox.SelectedIndex = (_selectedIndex > -1) ? _selectedIndex : 0;
				_editDatabaseComboBox.SelectedIndex = (_selectedIndex > -1) ? _selectedIndex : 0;
				_editDatabaseComboBox.Text = _allConnectionSettings[_selectedIndex].Alias;
				UpdateLogonViewTextAndComboboxes(_selectedIndex);
			}
			// The flag is reset last because loading the text boxes sets it to true through their
			// TextChanged handlers.
			ConnectionDetailsChanged = false;
		}

		/// <summary>
		/// The stored result is used only when alias, database and server all equal the text boxes
		/// exactly. Any other state, including no test yet, shows "Connection not tested" in black.
		/// </summary>
		private void SetConnectionTestResultColor()
		{
				// if there is already a connection test result
			if (_actualConnectionResult != null
				// and the connection name is equal
			    && _actualConnectionResult._connectionAlias == aliasTextBox.Text
				// the database name is equal
				&& _actualConnectionResult._databaseName == databaseIdTextBox.Text
				// and the server name is equal
			    && _actualConnectionResult._serverName == serverNameTextBox.Text)
			{
				switch (_actualConnectionResult._connectionResult)
				{
					case ConnectionResult.ConnectionOk:
						ConnectionTestResultLabel.Text = "Successful";
						ConnectionTestResultLabel.ForeColor = _alertSuccessColor;
						break;
					case ConnectionResult.ConnectionNotOk:
						ConnectionTestResultLabel.Text = "Connection failed";
						ConnectionTestResultLabel.ForeColor = _alertHighColor;
						break;
					default: // used for database connection mode not being tested
						ConnectionTestResultLabel.Text = "Connection not tested";
						ConnectionTestResultLabel.ForeColor = Color.Black;
						break;
				}
			}
			else
			{
				ConnectionTestResultLabel.Text = "Connection not tested";
				ConnectionTestResultLabel.ForeColor = Color.Black;
			}
		}

		private void UpdateLogonViewTextAndComboboxes(int selectedIndex)
		{
			aliasTextBox.Text = _allConnectionSettings[selectedIndex].Alias;
			serverNameTextBox.Text = _allConnectionSettings[selectedIndex].ServerName;
			databaseIdTextBox.Text = _allConnectionSettings[selectedIndex].DatabaseName;
			EnablingTextboxes();
		}

		private void EnablingTextboxes()
		{
			// The edit boxes are enabled only while the edit combo shows text. Save is always
			// disabled here and can only come back on through ButtonsHandling.
			aliasTextBox.Enabled = (_editDatabaseComboBox.Text.Length > 0) ? true : false;
			serverNameTextBox.Enabled = (_editDatabaseComboBox.Text.Length > 0) ? true : false;
			databaseIdTextBox.Enabled = (_editDatabaseComboBox.Text.Length > 0) ? true : false;
			saveButton.Enabled = false;
		}

		private void ButtonsHandling()
		{
			ActivateButtonsDatabaseConnections(connectButton);
			ActivateButtonsDatabaseConnections(saveButton);
			ActivateButtonsDatabaseConnections(clearButton);
			ActivateButtonsDatabaseConnections(removeButton);
		}

		/// <summary>
		/// Enables or disables one connection-panel button and sets its colours. With at least one
		/// entry, all three fields must be non-empty. Connect, Clear and Remove then need unchanged
		/// details, and Save compares the alias with the combo text and the server and database
		/// with the entry at _selectedIndex, together with the changed flag. With no entries, only
		/// Save can be enabled, and only once all three fields are filled.
		/// </summary>
		private void ActivateButtonsDatabaseConnections(Button button)
		{
			bool ButtonEnabledCondition = false;
			
			// at least 1 alias exist
			if (_allConnectionSettings.Length != 0)
			{
				if(!aliasTextBox.Text.Length.Equals(0) && !serverNameTextBox.Text.Length.Equals(0) && !databaseIdTextBox.Text.Length.Equals(0))
                {
					switch (button.Name)
					{
						case "clearButton":
							ButtonEnabledCondition = !ConnectionDetailsChanged;
						break;
						case "connectButton":
							ButtonEnabledCondition = !ConnectionDetailsChanged;
							break;
						case "removeButton":
							ButtonEnabledCondition = !ConnectionDetailsChanged;
							break;
						case "saveButton":
							ButtonEnabledCondition = ConnectionDetailsChanged &&
												!aliasTextBox.Text.Equals(_editDatabaseComboBox.Text) ||
											   (!serverNameTextBox.Text.Equals(_allConnectionSettings[_selectedIndex].ServerName))||											          
											  (!databaseIdTextBox.Text.Equals(_allConnectionSettings[_selectedIndex].DatabaseName));
							break;
						default:
							ButtonEnabledCondition = false;
							break;
					}
                }					
			}
			else // 0 aliases exist
			{
				ButtonEnabledCondition = button.Name.Equals("saveButton")
		                                        && aliasTextBox.Text.Length != 0
												&& serverNameTextBox.Text.Length != 0
												&& databaseIdTextBox.Text.Length != 0;
			}

			if (ButtonEnabledCondition)
			{
				button.Enabled = true;
				button.ForeColor = Color.Black;
				button.BackColor = Color.White;
			}
			else
			{
				button.Enabled = false;
				button.ForeColor = Color.LightGray;
				button.BackColor = Color.WhiteSmoke;
			}
		}

		// Button Enable Handling
		private void ActivateButtonsLogin(Button button)
		{
			// Same split as in loginButton_Click. "DOM\" gives an empty user name, so the button
			// is disabled.
			string fullUserName = _userTextBox.Text;
			string userDomain = fullUserName.Contains('\\') ? fullUserName.Substring(0, fullUserName.IndexOf('\\')) : Environment.UserDomainName;
			string userName = fullUserName.Contains('\\') ? fullUserName.Substring(fullUserName.IndexOf('\\') + 1) : fullUserName;
			string password = _passwordTextBox.Text;
			if ((userName.Length != 0) && (userDomain.Length != 0) && (password.Length != 0))
			{
				button.Enabled = true;
				button.ForeColor = Color.Black;
				button.BackColor = Color.White;
			}
			else
			{
				button.Enabled = false;
				button.ForeColor = Color.LightGray;
				button.BackColor = Color.WhiteSmoke;
			}
		}

		private static void StoreCredentials(string fullUserName, string domainName, string userName)
		{
			// A name without a backslash is saved as domain plus backslash plus name, so
			// InitializeFromStoredDetails reads back a qualified value. Settings.Default.Save
			// persists both values.
			if (!userName.Contains('\\'))
			{
				fullUserName = domainName + "\\" + userName;
			}
			Settings.Default.UserName = fullUserName;
			Settings.Default.DomainName = domainName;
			Settings.Default.Save();
		}

		private void CleardatabaseConnectionTextBoxes()
		{
			aliasTextBox.Text = "";
			serverNameTextBox.Text = "";
			databaseIdTextBox.Text = "";
		}

		/// <summary>
		/// Both lists are cleared and refilled from the same sequence so that their indexes keep
		/// lining up with _allConnectionSettings.
		/// </summary>
		private void UpdateDatabaseComboBoxes(System.Collections.Generic.IEnumerable<string> connections)
		{
			// update combobox in Edit Connection
			_editDatabaseComboBox.Items.Clear();
			_editDatabaseComboBox.Items.AddRange(connections.Select(s => (object)s).ToArray());

			// update combobox in Login
			_databaseComboBox.Items.Clear();
			_databaseComboBox.Items.AddRange(connections.Select(s => (object)s).ToArray());
		}

		#endregion Private Methods

		private void _domainLabel_MouseHover(object sender, EventArgs e)
		{
			_ToolTip.Show("To change current domain, type DOMAIN\\USER", _domainLabel);
		}

		private void _passwordTextBox_TextChanged(object sender, EventArgs e)
		{
			ActivateButtonsLogin(loginButton);
		}

		private void _editDatabaseComboBox_KeyPress(object sender, KeyPressEventArgs e)
		{
			// Arrow keys raise no KeyPress event, so changing the selection from the keyboard
			// still works.
			e.Handled = true; // Prevents the user editing the combobox text
		}
	}
}
