namespace Logon
{
	partial class LogonView
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LogonView));
			this.loginButton = new System.Windows.Forms.Button();
			this._userTextBox = new System.Windows.Forms.TextBox();
			this.userNameLabel = new System.Windows.Forms.Label();
			this.domainLabel = new System.Windows.Forms.Label();
			this._passwordTextBox = new System.Windows.Forms.TextBox();
			this.passwordLabel = new System.Windows.Forms.Label();
			this.databaseConnectionLabel = new System.Windows.Forms.Label();
			this.cancelButton = new System.Windows.Forms.Button();
			this.productHeaderLabel = new System.Windows.Forms.Label();
			this.versionLabel = new System.Windows.Forms.Label();
			this.versionNumberLabel = new System.Windows.Forms.Label();
			this.MimeraLogo = new System.Windows.Forms.PictureBox();
			this._domainLabel = new System.Windows.Forms.Label();
			this.editButton = new System.Windows.Forms.Button();
			this.panelLogin = new System.Windows.Forms.Panel();
			this.panelConnection = new System.Windows.Forms.Panel();
			this.ConnectionTestResultLabel = new System.Windows.Forms.Label();
			this.backButton = new System.Windows.Forms.Button();
			this.removeButton = new System.Windows.Forms.Button();
			this.saveButton = new System.Windows.Forms.Button();
			this.clearButton = new System.Windows.Forms.Button();
			this.connectButton = new System.Windows.Forms.Button();
			this.aliasTextBox = new System.Windows.Forms.TextBox();
			this.databaseIdTextBox = new System.Windows.Forms.TextBox();
			this.serverNameTextBox = new System.Windows.Forms.TextBox();
			this.aliasLabel = new System.Windows.Forms.Label();
			this.databaseIdLabel = new System.Windows.Forms.Label();
			this.serverNameLabel = new System.Windows.Forms.Label();
			this.connectioDetailsHeader = new System.Windows.Forms.Label();
			this.databaseHeaderLabel = new System.Windows.Forms.Label();
			this._editDatabaseComboBox = new System.Windows.Forms.ComboBox();
			this.HelpButton = new System.Windows.Forms.Button();
			this._databaseComboBox = new CustomComboBox();
			((System.ComponentModel.ISupportInitialize)(this.MimeraLogo)).BeginInit();
			this.panelLogin.SuspendLayout();
			this.panelConnection.SuspendLayout();
			this.SuspendLayout();
			// 
			// loginButton
			// 
			this.loginButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.loginButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.loginButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.loginButton.Location = new System.Drawing.Point(85, 232);
			this.loginButton.Name = "loginButton";
			this.loginButton.Size = new System.Drawing.Size(84, 27);
			this.loginButton.TabIndex = 0;
			this.loginButton.Text = "Log in";
			this.loginButton.UseVisualStyleBackColor = true;
			this.loginButton.Click += new System.EventHandler(this.loginButton_Click);
			this.loginButton.Paint += new System.Windows.Forms.PaintEventHandler(this.TestConnectButton_Paint);
			// 
			// _userTextBox
			// 
			this._userTextBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._userTextBox.Location = new System.Drawing.Point(85, 40);
			this._userTextBox.Name = "_userTextBox";
			this._userTextBox.Size = new System.Drawing.Size(350, 23);
			this._userTextBox.TabIndex = 1;
			this._userTextBox.TextChanged += new System.EventHandler(this._userTextBox_TextChanged);
			// 
			// userNameLabel
			// 
			this.userNameLabel.AutoSize = true;
			this.userNameLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.userNameLabel.Location = new System.Drawing.Point(82, 24);
			this.userNameLabel.Name = "userNameLabel";
			this.userNameLabel.Size = new System.Drawing.Size(72, 15);
			this.userNameLabel.TabIndex = 2;
			this.userNameLabel.Text = "User name:";
			// 
			// domainLabel
			// 
			this.domainLabel.AutoSize = true;
			this.domainLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.domainLabel.Location = new System.Drawing.Point(82, 70);
			this.domainLabel.Name = "domainLabel";
			this.domainLabel.Size = new System.Drawing.Size(54, 15);
			this.domainLabel.TabIndex = 4;
			this.domainLabel.Text = "Domain:";
			// 
			// _passwordTextBox
			// 
			this._passwordTextBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._passwordTextBox.Location = new System.Drawing.Point(85, 110);
			this._passwordTextBox.Name = "_passwordTextBox";
			this._passwordTextBox.PasswordChar = '*';
			this._passwordTextBox.Size = new System.Drawing.Size(348, 23);
			this._passwordTextBox.TabIndex = 2;
			this._passwordTextBox.TextChanged += new System.EventHandler(this._passwordTextBox_TextChanged);
			// 
			// passwordLabel
			// 
			this.passwordLabel.AutoSize = true;
			this.passwordLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.passwordLabel.Location = new System.Drawing.Point(82, 94);
			this.passwordLabel.Name = "passwordLabel";
			this.passwordLabel.Size = new System.Drawing.Size(66, 15);
			this.passwordLabel.TabIndex = 6;
			this.passwordLabel.Text = "Password:";
			// 
			// databaseConnectionLabel
			// 
			this.databaseConnectionLabel.AutoSize = true;
			this.databaseConnectionLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.databaseConnectionLabel.Location = new System.Drawing.Point(82, 159);
			this.databaseConnectionLabel.Name = "databaseConnectionLabel";
			this.databaseConnectionLabel.Size = new System.Drawing.Size(127, 15);
			this.databaseConnectionLabel.TabIndex = 7;
			this.databaseConnectionLabel.Text = "Database connection:";
			// 
			// cancelButton
			// 
			this.cancelButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cancelButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cancelButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.cancelButton.Location = new System.Drawing.Point(175, 232);
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.Size = new System.Drawing.Size(84, 27);
			this.cancelButton.TabIndex = 8;
			this.cancelButton.Text = "Cancel";
			this.cancelButton.UseVisualStyleBackColor = true;
			this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
			// 
			// productHeaderLabel
			// 
			this.productHeaderLabel.Font = new System.Drawing.Font("Arial", 20.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.productHeaderLabel.Location = new System.Drawing.Point(0, 124);
			this.productHeaderLabel.Name = "productHeaderLabel";
			this.productHeaderLabel.Size = new System.Drawing.Size(765, 29);
			this.productHeaderLabel.TabIndex = 10;
			this.productHeaderLabel.Text = "Solrato™ X100 Control Software";
			this.productHeaderLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// versionLabel
			// 
			this.versionLabel.AutoSize = true;
			this.versionLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.versionLabel.Location = new System.Drawing.Point(330, 162);
			this.versionLabel.Name = "versionLabel";
			this.versionLabel.Size = new System.Drawing.Size(51, 15);
			this.versionLabel.TabIndex = 11;
			this.versionLabel.Text = "Version:";
			// 
			// versionNumberLabel
			// 
			this.versionNumberLabel.AutoSize = true;
			this.versionNumberLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.versionNumberLabel.Location = new System.Drawing.Point(378, 162);
			this.versionNumberLabel.Name = "versionNumberLabel";
			this.versionNumberLabel.Size = new System.Drawing.Size(34, 15);
			this.versionNumberLabel.TabIndex = 12;
			this.versionNumberLabel.Text = "2.1.0";
			// 
			// MimeraLogo
			// 
			this.MimeraLogo.Image = ((System.Drawing.Image)(resources.GetObject("MimeraLogo.Image")));
			this.MimeraLogo.Location = new System.Drawing.Point(276, 28);
			this.MimeraLogo.Name = "MimeraLogo";
			this.MimeraLogo.Size = new System.Drawing.Size(202, 79);
			this.MimeraLogo.TabIndex = 13;
			this.MimeraLogo.TabStop = false;
			// 
			// _domainLabel
			// 
			this._domainLabel.AutoSize = true;
			this._domainLabel.BackColor = System.Drawing.Color.White;
			this._domainLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._domainLabel.Location = new System.Drawing.Point(134, 70);
			this._domainLabel.Name = "_domainLabel";
			this._domainLabel.Size = new System.Drawing.Size(65, 15);
			this._domainLabel.TabIndex = 15;
			this._domainLabel.Text = "TALDAREL";
			this._domainLabel.MouseHover += new System.EventHandler(this._domainLabel_MouseHover);
			// 
			// editButton
			// 
			this.editButton.BackColor = System.Drawing.SystemColors.Window;
			this.editButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.editButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.editButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.editButton.Location = new System.Drawing.Point(386, 175);
			this.editButton.Name = "editButton";
			this.editButton.Size = new System.Drawing.Size(49, 25);
			this.editButton.TabIndex = 6;
			this.editButton.Text = "Edit";
			this.editButton.UseVisualStyleBackColor = true;
			this.editButton.Click += new System.EventHandler(this.editButton_Click);
			// 
			// panelLogin
			// 
			this.panelLogin.Controls.Add(this._passwordTextBox);
			this.panelLogin.Controls.Add(this.editButton);
			this.panelLogin.Controls.Add(this.loginButton);
			this.panelLogin.Controls.Add(this._domainLabel);
			this.panelLogin.Controls.Add(this._userTextBox);
			this.panelLogin.Controls.Add(this.userNameLabel);
			this.panelLogin.Controls.Add(this.domainLabel);
			this.panelLogin.Controls.Add(this.passwordLabel);
			this.panelLogin.Controls.Add(this._databaseComboBox);
			this.panelLogin.Controls.Add(this.databaseConnectionLabel);
			this.panelLogin.Controls.Add(this.cancelButton);
			this.panelLogin.Location = new System.Drawing.Point(119, 202);
			this.panelLogin.Name = "panelLogin";
			this.panelLogin.Size = new System.Drawing.Size(546, 317);
			this.panelLogin.TabIndex = 18;
			// 
			// panelConnection
			// 
			this.panelConnection.Controls.Add(this.ConnectionTestResultLabel);
			this.panelConnection.Controls.Add(this.backButton);
			this.panelConnection.Controls.Add(this.removeButton);
			this.panelConnection.Controls.Add(this.saveButton);
			this.panelConnection.Controls.Add(this.clearButton);
			this.panelConnection.Controls.Add(this.connectButton);
			this.panelConnection.Controls.Add(this.aliasTextBox);
			this.panelConnection.Controls.Add(this.databaseIdTextBox);
			this.panelConnection.Controls.Add(this.serverNameTextBox);
			this.panelConnection.Controls.Add(this.aliasLabel);
			this.panelConnection.Controls.Add(this.databaseIdLabel);
			this.panelConnection.Controls.Add(this.serverNameLabel);
			this.panelConnection.Controls.Add(this.connectioDetailsHeader);
			this.panelConnection.Controls.Add(this.databaseHeaderLabel);
			this.panelConnection.Controls.Add(this._editDatabaseComboBox);
			this.panelConnection.Location = new System.Drawing.Point(124, 191);
			this.panelConnection.Name = "panelConnection";
			this.panelConnection.Size = new System.Drawing.Size(549, 348);
			this.panelConnection.TabIndex = 19;
			// 
			// ConnectionTestResultLabel
			// 
			this.ConnectionTestResultLabel.AutoSize = true;
			this.ConnectionTestResultLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ConnectionTestResultLabel.Location = new System.Drawing.Point(79, 287);
			this.ConnectionTestResultLabel.Name = "ConnectionTestResultLabel";
			this.ConnectionTestResultLabel.Size = new System.Drawing.Size(0, 15);
			this.ConnectionTestResultLabel.TabIndex = 33;
			// 
			// backButton
			// 
			this.backButton.BackColor = System.Drawing.Color.MediumBlue;
			this.backButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.backButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.backButton.ForeColor = System.Drawing.Color.White;
			this.backButton.Location = new System.Drawing.Point(80, 319);
			this.backButton.Name = "backButton";
			this.backButton.Size = new System.Drawing.Size(64, 26);
			this.backButton.TabIndex = 32;
			this.backButton.Text = "Back";
			this.backButton.UseVisualStyleBackColor = false;
			this.backButton.Click += new System.EventHandler(this.backButton_Click);
			// 
			// removeButton
			// 
			this.removeButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.removeButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.removeButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.removeButton.Location = new System.Drawing.Point(346, 248);
			this.removeButton.Name = "removeButton";
			this.removeButton.Size = new System.Drawing.Size(83, 27);
			this.removeButton.TabIndex = 31;
			this.removeButton.Text = "Remove";
			this.removeButton.UseVisualStyleBackColor = true;
			this.removeButton.Click += new System.EventHandler(this.removeButton_Click);
			this.removeButton.Paint += new System.Windows.Forms.PaintEventHandler(this.TestConnectButton_Paint);
			// 
			// saveButton
			// 
			this.saveButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.saveButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.saveButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.saveButton.Location = new System.Drawing.Point(257, 248);
			this.saveButton.Name = "saveButton";
			this.saveButton.Size = new System.Drawing.Size(83, 27);
			this.saveButton.TabIndex = 30;
			this.saveButton.Text = "Save";
			this.saveButton.UseVisualStyleBackColor = true;
			this.saveButton.Click += new System.EventHandler(this.saveButton_Click);
			this.saveButton.Paint += new System.Windows.Forms.PaintEventHandler(this.TestConnectButton_Paint);
			// 
			// clearButton
			// 
			this.clearButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.clearButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.clearButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.clearButton.Location = new System.Drawing.Point(169, 248);
			this.clearButton.Name = "clearButton";
			this.clearButton.Size = new System.Drawing.Size(83, 27);
			this.clearButton.TabIndex = 29;
			this.clearButton.Text = "Clear";
			this.clearButton.UseVisualStyleBackColor = true;
			this.clearButton.Click += new System.EventHandler(this.clearButton_Click);
			this.clearButton.Paint += new System.Windows.Forms.PaintEventHandler(this.TestConnectButton_Paint);
			// 
			// connectButton
			// 
			this.connectButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.connectButton.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.connectButton.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
			this.connectButton.Location = new System.Drawing.Point(80, 248);
			this.connectButton.Name = "connectButton";
			this.connectButton.Size = new System.Drawing.Size(83, 27);
			this.connectButton.TabIndex = 28;
			this.connectButton.Text = "Connect";
			this.connectButton.UseVisualStyleBackColor = true;
			this.connectButton.Click += new System.EventHandler(this.connectButton_Click);
			this.connectButton.Paint += new System.Windows.Forms.PaintEventHandler(this.TestConnectButton_Paint);
			// 
			// aliasTextBox
			// 
			this.aliasTextBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.aliasTextBox.Location = new System.Drawing.Point(161, 202);
			this.aliasTextBox.Name = "aliasTextBox";
			this.aliasTextBox.Size = new System.Drawing.Size(269, 23);
			this.aliasTextBox.TabIndex = 27;
			this.aliasTextBox.TextChanged += new System.EventHandler(this.aliasTextBox_TextChanged);
			// 
			// databaseIdTextBox
			// 
			this.databaseIdTextBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.databaseIdTextBox.Location = new System.Drawing.Point(161, 168);
			this.databaseIdTextBox.Name = "databaseIdTextBox";
			this.databaseIdTextBox.Size = new System.Drawing.Size(269, 23);
			this.databaseIdTextBox.TabIndex = 26;
			this.databaseIdTextBox.TextChanged += new System.EventHandler(this.databaseIdTextBox_TextChanged);
			// 
			// serverNameTextBox
			// 
			this.serverNameTextBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.serverNameTextBox.Location = new System.Drawing.Point(161, 132);
			this.serverNameTextBox.Name = "serverNameTextBox";
			this.serverNameTextBox.Size = new System.Drawing.Size(269, 23);
			this.serverNameTextBox.TabIndex = 25;
			this.serverNameTextBox.TextChanged += new System.EventHandler(this.serverNameTextBox_TextChanged);
			// 
			// aliasLabel
			// 
			this.aliasLabel.AutoSize = true;
			this.aliasLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.aliasLabel.Location = new System.Drawing.Point(77, 208);
			this.aliasLabel.Name = "aliasLabel";
			this.aliasLabel.Size = new System.Drawing.Size(34, 15);
			this.aliasLabel.TabIndex = 24;
			this.aliasLabel.Text = "Alias";
			// 
			// databaseIdLabel
			// 
			this.databaseIdLabel.AutoSize = true;
			this.databaseIdLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.databaseIdLabel.Location = new System.Drawing.Point(77, 174);
			this.databaseIdLabel.Name = "databaseIdLabel";
			this.databaseIdLabel.Size = new System.Drawing.Size(74, 15);
			this.databaseIdLabel.TabIndex = 23;
			this.databaseIdLabel.Text = "Database id";
			// 
			// serverNameLabel
			// 
			this.serverNameLabel.AutoSize = true;
			this.serverNameLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.serverNameLabel.Location = new System.Drawing.Point(77, 138);
			this.serverNameLabel.Name = "serverNameLabel";
			this.serverNameLabel.Size = new System.Drawing.Size(77, 15);
			this.serverNameLabel.TabIndex = 22;
			this.serverNameLabel.Text = "Server name";
			// 
			// connectioDetailsHeader
			// 
			this.connectioDetailsHeader.AutoSize = true;
			this.connectioDetailsHeader.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.connectioDetailsHeader.Location = new System.Drawing.Point(77, 96);
			this.connectioDetailsHeader.Name = "connectioDetailsHeader";
			this.connectioDetailsHeader.Size = new System.Drawing.Size(113, 15);
			this.connectioDetailsHeader.TabIndex = 21;
			this.connectioDetailsHeader.Text = "Connection details:";
			// 
			// databaseHeaderLabel
			// 
			this.databaseHeaderLabel.AutoSize = true;
			this.databaseHeaderLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.databaseHeaderLabel.Location = new System.Drawing.Point(77, 35);
			this.databaseHeaderLabel.Name = "databaseHeaderLabel";
			this.databaseHeaderLabel.Size = new System.Drawing.Size(61, 15);
			this.databaseHeaderLabel.TabIndex = 20;
			this.databaseHeaderLabel.Text = "Database";
			// 
			// _editDatabaseComboBox
			// 
			this._editDatabaseComboBox.BackColor = System.Drawing.Color.White;
			this._editDatabaseComboBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._editDatabaseComboBox.Location = new System.Drawing.Point(80, 51);
			this._editDatabaseComboBox.Name = "_editDatabaseComboBox";
			this._editDatabaseComboBox.Size = new System.Drawing.Size(350, 24);
			this._editDatabaseComboBox.TabIndex = 19;
			this._editDatabaseComboBox.SelectedIndexChanged += new System.EventHandler(this._editDatabaseComboBox_SelectedIndexChanged);
			this._editDatabaseComboBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this._editDatabaseComboBox_KeyPress);
			// 
			// HelpButton
			// 
			this.HelpButton.BackgroundImage = global::Logon.Properties.Resources.helpButton;
			this.HelpButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.HelpButton.FlatAppearance.BorderSize = 0;
			this.HelpButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.HelpButton.Location = new System.Drawing.Point(668, 12);
			this.HelpButton.Name = "HelpButton";
			this.HelpButton.Size = new System.Drawing.Size(74, 30);
			this.HelpButton.TabIndex = 20;
			this.HelpButton.UseVisualStyleBackColor = true;
			this.HelpButton.Click += new System.EventHandler(this.help_Click);
			// 
			// _databaseComboBox
			// 
			this._databaseComboBox.BackColor = System.Drawing.Color.White;
			this._databaseComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this._databaseComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this._databaseComboBox.Font = new System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._databaseComboBox.FormattingEnabled = true;
			this._databaseComboBox.Location = new System.Drawing.Point(85, 175);
			this._databaseComboBox.Name = "_databaseComboBox";
			this._databaseComboBox.Size = new System.Drawing.Size(295, 24);
			this._databaseComboBox.TabIndex = 5;
			this._databaseComboBox.SelectedIndexChanged += new System.EventHandler(this._databaseComboBox_SelectedIndexChanged);
			// 
			// LogonView
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Window;
			this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.ClientSize = new System.Drawing.Size(765, 577);
			this.ControlBox = false;
			this.Controls.Add(this.HelpButton);
			this.Controls.Add(this.MimeraLogo);
			this.Controls.Add(this.versionNumberLabel);
			this.Controls.Add(this.versionLabel);
			this.Controls.Add(this.productHeaderLabel);
			this.Controls.Add(this.panelConnection);
			this.Controls.Add(this.panelLogin);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("Control.Icon")));
			this.Name = "LogonView";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			((System.ComponentModel.ISupportInitialize)(this.MimeraLogo)).EndInit();
			this.panelLogin.ResumeLayout(false);
			this.panelLogin.PerformLayout();
			this.panelConnection.ResumeLayout(false);
			this.panelConnection.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.Button loginButton;
		private System.Windows.Forms.TextBox _userTextBox;
		private System.Windows.Forms.Label userNameLabel;
		private System.Windows.Forms.Label domainLabel;
		private System.Windows.Forms.TextBox _passwordTextBox;
		private System.Windows.Forms.Label passwordLabel;
		private CustomComboBox _databaseComboBox;
		private System.Windows.Forms.Label databaseConnectionLabel;
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.Label productHeaderLabel;
		private System.Windows.Forms.Label versionLabel;
		private System.Windows.Forms.Label versionNumberLabel;
		private System.Windows.Forms.PictureBox MimeraLogo;
		private System.Windows.Forms.Label _domainLabel;
		private System.Windows.Forms.Button editButton;
		private System.Windows.Forms.Panel panelLogin;
		private System.Windows.Forms.Panel panelConnection;
		private System.Windows.Forms.Button removeButton;
		private System.Windows.Forms.Button saveButton;
		private System.Windows.Forms.Button clearButton;
		private System.Windows.Forms.Button connectButton;
		private System.Windows.Forms.TextBox aliasTextBox;
		private System.Windows.Forms.TextBox databaseIdTextBox;
		private System.Windows.Forms.TextBox serverNameTextBox;
		private System.Windows.Forms.Label aliasLabel;
		private System.Windows.Forms.Label databaseIdLabel;
		private System.Windows.Forms.Label serverNameLabel;
		private System.Windows.Forms.Label connectioDetailsHeader;
		private System.Windows.Forms.Label databaseHeaderLabel;
		private System.Windows.Forms.Button backButton;
		private System.Windows.Forms.Label ConnectionTestResultLabel;
		private System.Windows.Forms.Button HelpButton;
		private System.Windows.Forms.ComboBox _editDatabaseComboBox;
	}
}
