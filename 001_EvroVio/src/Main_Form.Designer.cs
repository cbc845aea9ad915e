namespace EvroVio
{
    partial class Main_Form
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Main_Form));
            System.Windows.Forms.ListViewItem listViewItem1 = ((System.Windows.Forms.ListViewItem)(resources.GetObject("lView_TicketItems.Items")));
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel2 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel3 = new System.Windows.Forms.ToolStripStatusLabel();
            this.tabControlBar = new System.Windows.Forms.TabControl();
            this.tab_DongleLServer = new System.Windows.Forms.TabPage();
            this.panel_T1_NoDongleFound = new System.Windows.Forms.Panel();
            this.label_T1_NoDongleFound = new System.Windows.Forms.Label();
            this.lView_ServerContent = new System.Windows.Forms.ListView();
            this.columnHeader6 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader1 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader2 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader3 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader4 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader8 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader13 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.panel1 = new System.Windows.Forms.Panel();
            this.cB_showExpired = new System.Windows.Forms.CheckBox();
            this.button_reloadServerContent = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.DropDown_CmContainer = new System.Windows.Forms.ComboBox();
            this.B_Refresh_CmContainer = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.tab_ActivationCode = new System.Windows.Forms.TabPage();
            this.lView_TicketItems = new System.Windows.Forms.ListView();
            this.columnHeader7 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader9 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader10 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader11 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader12 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.panel_Placeholder2 = new System.Windows.Forms.Panel();
            this.panel_Placeholder = new System.Windows.Forms.Panel();
            this.panel_Quelle = new System.Windows.Forms.Panel();
            this.btn_Update = new System.Windows.Forms.Button();
            this.button_Refresh_Source = new System.Windows.Forms.Button();
            this.label9 = new System.Windows.Forms.Label();
            this.btn_DeactivateTicket = new System.Windows.Forms.Button();
            this.DropDown_Source = new System.Windows.Forms.ComboBox();
            this.label10 = new System.Windows.Forms.Label();
            this.panel_Ziel = new System.Windows.Forms.Panel();
            this.btn_RefreshCmConTypes = new System.Windows.Forms.Button();
            this.DropDown_ContainerTypes = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label_AmountContainers = new System.Windows.Forms.Label();
            this.button_RefreshDestinationList = new System.Windows.Forms.Button();
            this.label8 = new System.Windows.Forms.Label();
            this.btn_ActivateTicket = new System.Windows.Forms.Button();
            this.DropDown_Destination = new System.Windows.Forms.ComboBox();
            this.label_Destination_Containers = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.label_TicketStatus = new System.Windows.Forms.Label();
            this.btn_TicketContent = new System.Windows.Forms.Button();
            this.textBox_TicketNrPt5 = new System.Windows.Forms.TextBox();
            this.textBox_TicketNrPt4 = new System.Windows.Forms.TextBox();
            this.textBox_TicketNrPt3 = new System.Windows.Forms.TextBox();
            this.textBox_TicketNrPt2 = new System.Windows.Forms.TextBox();
            this.textBox_TicketNrPt1 = new System.Windows.Forms.TextBox();
            this.label_T2_NewTicket = new System.Windows.Forms.Label();
            this.button_AddTicket = new System.Windows.Forms.Button();
            this.btn_reloadTicket = new System.Windows.Forms.Button();
            this.cB_TicketList = new System.Windows.Forms.ComboBox();
            this.label_T2_Ticket_List = new System.Windows.Forms.Label();
            this.tab_Config = new System.Windows.Forms.TabPage();
            this.groupBox_Network = new System.Windows.Forms.GroupBox();
            this.infoIconTab3 = new System.Windows.Forms.PictureBox();
            this.label_T3_ServerList = new System.Windows.Forms.Label();
            this.config_list_of_servers = new System.Windows.Forms.Label();
            this.button_Add_Server = new System.Windows.Forms.Button();
            this.config_status_license_server = new System.Windows.Forms.Label();
            this.label_T3_Serverstatus = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label_T3_Servername = new System.Windows.Forms.Label();
            this.tB_RemoteServerList = new System.Windows.Forms.TextBox();
            this.panel5 = new System.Windows.Forms.Panel();
            this.splitter3 = new System.Windows.Forms.Splitter();
            this.tab_About = new System.Windows.Forms.TabPage();
            this.label_T4_Version = new System.Windows.Forms.Label();
            this.label_T4_Copyright = new System.Windows.Forms.Label();
            this.label_T4_Product = new System.Windows.Forms.Label();
            this.timer_splash = new System.Windows.Forms.Timer(this.components);
            this.toolTip_ServerInfo = new System.Windows.Forms.ToolTip(this.components);
            this.timer_tab2delay = new System.Windows.Forms.Timer(this.components);
            this.statusStrip1.SuspendLayout();
            this.tabControlBar.SuspendLayout();
            this.tab_DongleLServer.SuspendLayout();
            this.panel_T1_NoDongleFound.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.tab_ActivationCode.SuspendLayout();
            this.panel_Placeholder.SuspendLayout();
            this.panel_Quelle.SuspendLayout();
            this.panel_Ziel.SuspendLayout();
            this.panel3.SuspendLayout();
            this.tab_Config.SuspendLayout();
            this.groupBox_Network.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.infoIconTab3)).BeginInit();
            this.tab_About.SuspendLayout();
            this.SuspendLayout();
            // 
            // statusStrip1
            // 
            resources.ApplyResources(this.statusStrip1, "statusStrip1");
            this.statusStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible;
            this.statusStrip1.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel1,
            this.toolStripStatusLabel2,
            this.toolStripStatusLabel3});
            this.statusStrip1.Name = "statusStrip1";
            // 
            // toolStripStatusLabel1
            // 
            resources.ApplyResources(this.toolStripStatusLabel1, "toolStripStatusLabel1");
            this.toolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Padding = new System.Windows.Forms.Padding(5, 0, 5, 0);
            this.toolStripStatusLabel1.Spring = true;
            // 
            // toolStripStatusLabel2
            // 
            resources.ApplyResources(this.toolStripStatusLabel2, "toolStripStatusLabel2");
            this.toolStripStatusLabel2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabel2.Name = "toolStripStatusLabel2";
            this.toolStripStatusLabel2.Padding = new System.Windows.Forms.Padding(5, 0, 5, 0);
            this.toolStripStatusLabel2.Spring = true;
            // 
            // toolStripStatusLabel3
            // 
            resources.ApplyResources(this.toolStripStatusLabel3, "toolStripStatusLabel3");
            this.toolStripStatusLabel3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left;
            this.toolStripStatusLabel3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabel3.Name = "toolStripStatusLabel3";
            this.toolStripStatusLabel3.Padding = new System.Windows.Forms.Padding(5, 0, 5, 0);
            this.toolStripStatusLabel3.Spring = true;
            // 
            // tabControlBar
            // 
            this.tabControlBar.Controls.Add(this.tab_DongleLServer);
            this.tabControlBar.Controls.Add(this.tab_ActivationCode);
            this.tabControlBar.Controls.Add(this.tab_Config);
            this.tabControlBar.Controls.Add(this.tab_About);
            resources.ApplyResources(this.tabControlBar, "tabControlBar");
            this.tabControlBar.Multiline = true;
            this.tabControlBar.Name = "tabControlBar";
            this.tabControlBar.SelectedIndex = 0;
            this.tabControlBar.SelectedIndexChanged += new System.EventHandler(this.tabControlBar_SelectedIndexChanged);
            // 
            // tab_DongleLServer
            // 
            this.tab_DongleLServer.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tab_DongleLServer.Controls.Add(this.panel_T1_NoDongleFound);
            this.tab_DongleLServer.Controls.Add(this.lView_ServerContent);
            this.tab_DongleLServer.Controls.Add(this.panel1);
            this.tab_DongleLServer.Controls.Add(this.panel2);
            resources.ApplyResources(this.tab_DongleLServer, "tab_DongleLServer");
            this.tab_DongleLServer.Name = "tab_DongleLServer";
            // 
            // panel_T1_NoDongleFound
            // 
            this.panel_T1_NoDongleFound.Controls.Add(this.label_T1_NoDongleFound);
            resources.ApplyResources(this.panel_T1_NoDongleFound, "panel_T1_NoDongleFound");
            this.panel_T1_NoDongleFound.Name = "panel_T1_NoDongleFound";
            // 
            // label_T1_NoDongleFound
            // 
            resources.ApplyResources(this.label_T1_NoDongleFound, "label_T1_NoDongleFound");
            this.label_T1_NoDongleFound.Name = "label_T1_NoDongleFound";
            // 
            // lView_ServerContent
            // 
            this.lView_ServerContent.BackColor = System.Drawing.SystemColors.ControlLight;
            this.lView_ServerContent.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader6,
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader8,
            this.columnHeader13});
            resources.ApplyResources(this.lView_ServerContent, "lView_ServerContent");
            this.lView_ServerContent.FullRowSelect = true;
            this.lView_ServerContent.HideSelection = false;
            this.lView_ServerContent.Name = "lView_ServerContent";
            this.lView_ServerContent.UseCompatibleStateImageBehavior = false;
            this.lView_ServerContent.View = System.Windows.Forms.View.Details;
            this.lView_ServerContent.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.LView_ServerContent_SortColumn);
            this.lView_ServerContent.SelectedIndexChanged += new System.EventHandler(this.LView_ServerContent_SelectedIndexChanged);
            this.lView_ServerContent.Resize += new System.EventHandler(this.LView_ServerContent_Resize);
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader8
            // 
            resources.ApplyResources(this.columnHeader8, "columnHeader8");
            // 
            // columnHeader13
            // 
            resources.ApplyResources(this.columnHeader13, "columnHeader13");
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.cB_showExpired);
            this.panel1.Controls.Add(this.button_reloadServerContent);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // cB_showExpired
            // 
            resources.ApplyResources(this.cB_showExpired, "cB_showExpired");
            this.cB_showExpired.Name = "cB_showExpired";
            this.cB_showExpired.UseVisualStyleBackColor = true;
            // 
            // button_reloadServerContent
            // 
            resources.ApplyResources(this.button_reloadServerContent, "button_reloadServerContent");
            this.button_reloadServerContent.Name = "button_reloadServerContent";
            this.button_reloadServerContent.UseVisualStyleBackColor = true;
            this.button_reloadServerContent.Click += new System.EventHandler(this.Button_reloadServerContent_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.DropDown_CmContainer);
            this.panel2.Controls.Add(this.B_Refresh_CmContainer);
            this.panel2.Controls.Add(this.label1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // DropDown_CmContainer
            // 
            resources.ApplyResources(this.DropDown_CmContainer, "DropDown_CmContainer");
            this.DropDown_CmContainer.FormattingEnabled = true;
            this.DropDown_CmContainer.Items.AddRange(new object[] {
            resources.GetString("DropDown_CmContainer.Items")});
            this.DropDown_CmContainer.Name = "DropDown_CmContainer";
            this.DropDown_CmContainer.SelectedIndexChanged += new System.EventHandler(this.DropDown_Dongle_SelectedIndexChanged);
            // 
            // B_Refresh_CmContainer
            // 
            resources.ApplyResources(this.B_Refresh_CmContainer, "B_Refresh_CmContainer");
            this.B_Refresh_CmContainer.BackColor = System.Drawing.Color.WhiteSmoke;
            this.B_Refresh_CmContainer.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray;
            this.B_Refresh_CmContainer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGoldenrod;
            this.B_Refresh_CmContainer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.B_Refresh_CmContainer.Name = "B_Refresh_CmContainer";
            this.B_Refresh_CmContainer.UseVisualStyleBackColor = false;
            this.B_Refresh_CmContainer.Click += new System.EventHandler(this.B_Refresh_Dongle_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // tab_ActivationCode
            // 
            this.tab_ActivationCode.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tab_ActivationCode.Controls.Add(this.lView_TicketItems);
            this.tab_ActivationCode.Controls.Add(this.panel_Placeholder2);
            this.tab_ActivationCode.Controls.Add(this.panel_Placeholder);
            this.tab_ActivationCode.Controls.Add(this.panel3);
            resources.ApplyResources(this.tab_ActivationCode, "tab_ActivationCode");
            this.tab_ActivationCode.Name = "tab_ActivationCode";
            // 
            // lView_TicketItems
            // 
            this.lView_TicketItems.BackColor = System.Drawing.SystemColors.ControlLight;
            this.lView_TicketItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader7,
            this.columnHeader9,
            this.columnHeader10,
            this.columnHeader11,
            this.columnHeader12});
            this.lView_TicketItems.FullRowSelect = true;
            this.lView_TicketItems.HideSelection = false;
            this.lView_TicketItems.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1});
            resources.ApplyResources(this.lView_TicketItems, "lView_TicketItems");
            this.lView_TicketItems.Name = "lView_TicketItems";
            this.lView_TicketItems.UseCompatibleStateImageBehavior = false;
            this.lView_TicketItems.View = System.Windows.Forms.View.Details;
            this.lView_TicketItems.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.LView_TicketItems_SortColumn);
            this.lView_TicketItems.Resize += new System.EventHandler(this.LView_TicketItems_Resize);
            // 
            // columnHeader7
            // 
            resources.ApplyResources(this.columnHeader7, "columnHeader7");
            // 
            // columnHeader9
            // 
            resources.ApplyResources(this.columnHeader9, "columnHeader9");
            // 
            // columnHeader10
            // 
            resources.ApplyResources(this.columnHeader10, "columnHeader10");
            // 
            // columnHeader11
            // 
            resources.ApplyResources(this.columnHeader11, "columnHeader11");
            // 
            // columnHeader12
            // 
            resources.ApplyResources(this.columnHeader12, "columnHeader12");
            // 
            // panel_Placeholder2
            // 
            resources.ApplyResources(this.panel_Placeholder2, "panel_Placeholder2");
            this.panel_Placeholder2.Name = "panel_Placeholder2";
            // 
            // panel_Placeholder
            // 
            this.panel_Placeholder.Controls.Add(this.panel_Quelle);
            this.panel_Placeholder.Controls.Add(this.panel_Ziel);
            resources.ApplyResources(this.panel_Placeholder, "panel_Placeholder");
            this.panel_Placeholder.Name = "panel_Placeholder";
            // 
            // panel_Quelle
            // 
            this.panel_Quelle.Controls.Add(this.btn_Update);
            this.panel_Quelle.Controls.Add(this.button_Refresh_Source);
            this.panel_Quelle.Controls.Add(this.label9);
            this.panel_Quelle.Controls.Add(this.btn_DeactivateTicket);
            this.panel_Quelle.Controls.Add(this.DropDown_Source);
            this.panel_Quelle.Controls.Add(this.label10);
            resources.ApplyResources(this.panel_Quelle, "panel_Quelle");
            this.panel_Quelle.Name = "panel_Quelle";
            // 
            // btn_Update
            // 
            resources.ApplyResources(this.btn_Update, "btn_Update");
            this.btn_Update.Name = "btn_Update";
            this.btn_Update.UseVisualStyleBackColor = true;
            this.btn_Update.Click += new System.EventHandler(this.Btn_Update_Click);
            // 
            // button_Refresh_Source
            // 
            resources.ApplyResources(this.button_Refresh_Source, "button_Refresh_Source");
            this.button_Refresh_Source.Name = "button_Refresh_Source";
            this.button_Refresh_Source.UseVisualStyleBackColor = true;
            this.button_Refresh_Source.Click += new System.EventHandler(this.Button_Refresh_Source_Click);
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // btn_DeactivateTicket
            // 
            resources.ApplyResources(this.btn_DeactivateTicket, "btn_DeactivateTicket");
            this.btn_DeactivateTicket.Name = "btn_DeactivateTicket";
            this.btn_DeactivateTicket.UseVisualStyleBackColor = true;
            this.btn_DeactivateTicket.Click += new System.EventHandler(this.Btn_DeactivateTicket_Click);
            // 
            // DropDown_Source
            // 
            resources.ApplyResources(this.DropDown_Source, "DropDown_Source");
            this.DropDown_Source.FormattingEnabled = true;
            this.DropDown_Source.Name = "DropDown_Source";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // panel_Ziel
            // 
            this.panel_Ziel.Controls.Add(this.btn_RefreshCmConTypes);
            this.panel_Ziel.Controls.Add(this.DropDown_ContainerTypes);
            this.panel_Ziel.Controls.Add(this.label2);
            this.panel_Ziel.Controls.Add(this.label_AmountContainers);
            this.panel_Ziel.Controls.Add(this.button_RefreshDestinationList);
            this.panel_Ziel.Controls.Add(this.label8);
            this.panel_Ziel.Controls.Add(this.btn_ActivateTicket);
            this.panel_Ziel.Controls.Add(this.DropDown_Destination);
            this.panel_Ziel.Controls.Add(this.label_Destination_Containers);
            resources.ApplyResources(this.panel_Ziel, "panel_Ziel");
            this.panel_Ziel.Name = "panel_Ziel";
            // 
            // btn_RefreshCmConTypes
            // 
            resources.ApplyResources(this.btn_RefreshCmConTypes, "btn_RefreshCmConTypes");
            this.btn_RefreshCmConTypes.Name = "btn_RefreshCmConTypes";
            this.btn_RefreshCmConTypes.UseVisualStyleBackColor = true;
            this.btn_RefreshCmConTypes.Click += new System.EventHandler(this.Btn_RefreshCmConTypes_Click);
            // 
            // DropDown_ContainerTypes
            // 
            resources.ApplyResources(this.DropDown_ContainerTypes, "DropDown_ContainerTypes");
            this.DropDown_ContainerTypes.FormattingEnabled = true;
            this.DropDown_ContainerTypes.Name = "DropDown_ContainerTypes";
            this.DropDown_ContainerTypes.SelectedIndexChanged += new System.EventHandler(this.DropDown_ContainerTypes_SelectedIndexChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label_AmountContainers
            // 
            resources.ApplyResources(this.label_AmountContainers, "label_AmountContainers");
            this.label_AmountContainers.Name = "label_AmountContainers";
            // 
            // button_RefreshDestinationList
            // 
            resources.ApplyResources(this.button_RefreshDestinationList, "button_RefreshDestinationList");
            this.button_RefreshDestinationList.Name = "button_RefreshDestinationList";
            this.button_RefreshDestinationList.UseVisualStyleBackColor = true;
            this.button_RefreshDestinationList.Click += new System.EventHandler(this.Button_RefreshDestinationList_Click);
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // btn_ActivateTicket
            // 
            resources.ApplyResources(this.btn_ActivateTicket, "btn_ActivateTicket");
            this.btn_ActivateTicket.Name = "btn_ActivateTicket";
            this.btn_ActivateTicket.UseVisualStyleBackColor = true;
            this.btn_ActivateTicket.Click += new System.EventHandler(this.Btn_ActivateTicket_Click);
            // 
            // DropDown_Destination
            // 
            resources.ApplyResources(this.DropDown_Destination, "DropDown_Destination");
            this.DropDown_Destination.FormattingEnabled = true;
            this.DropDown_Destination.Name = "DropDown_Destination";
            // 
            // label_Destination_Containers
            // 
            resources.ApplyResources(this.label_Destination_Containers, "label_Destination_Containers");
            this.label_Destination_Containers.Name = "label_Destination_Containers";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.label_TicketStatus);
            this.panel3.Controls.Add(this.btn_TicketContent);
            this.panel3.Controls.Add(this.textBox_TicketNrPt5);
            this.panel3.Controls.Add(this.textBox_TicketNrPt4);
            this.panel3.Controls.Add(this.textBox_TicketNrPt3);
            this.panel3.Controls.Add(this.textBox_TicketNrPt2);
            this.panel3.Controls.Add(this.textBox_TicketNrPt1);
            this.panel3.Controls.Add(this.label_T2_NewTicket);
            this.panel3.Controls.Add(this.button_AddTicket);
            this.panel3.Controls.Add(this.btn_reloadTicket);
            this.panel3.Controls.Add(this.cB_TicketList);
            this.panel3.Controls.Add(this.label_T2_Ticket_List);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // label_TicketStatus
            // 
            resources.ApplyResources(this.label_TicketStatus, "label_TicketStatus");
            this.label_TicketStatus.Name = "label_TicketStatus";
            // 
            // btn_TicketContent
            // 
            resources.ApplyResources(this.btn_TicketContent, "btn_TicketContent");
            this.btn_TicketContent.Name = "btn_TicketContent";
            this.btn_TicketContent.UseVisualStyleBackColor = true;
            this.btn_TicketContent.Click += new System.EventHandler(this.Btn_TicketContent_Click);
            // 
            // textBox_TicketNrPt5
            // 
            resources.ApplyResources(this.textBox_TicketNrPt5, "textBox_TicketNrPt5");
            this.textBox_TicketNrPt5.Name = "textBox_TicketNrPt5";
            this.textBox_TicketNrPt5.TextChanged += new System.EventHandler(this.TextBox_TicketNrPt5_TextChanged);
            // 
            // textBox_TicketNrPt4
            // 
            resources.ApplyResources(this.textBox_TicketNrPt4, "textBox_TicketNrPt4");
            this.textBox_TicketNrPt4.Name = "textBox_TicketNrPt4";
            this.textBox_TicketNrPt4.TextChanged += new System.EventHandler(this.TextBox_TicketNrPt4_TextChanged);
            // 
            // textBox_TicketNrPt3
            // 
            resources.ApplyResources(this.textBox_TicketNrPt3, "textBox_TicketNrPt3");
            this.textBox_TicketNrPt3.Name = "textBox_TicketNrPt3";
            this.textBox_TicketNrPt3.TextChanged += new System.EventHandler(this.TextBox_TicketNrPt3_TextChanged);
            // 
            // textBox_TicketNrPt2
            // 
            resources.ApplyResources(this.textBox_TicketNrPt2, "textBox_TicketNrPt2");
            this.textBox_TicketNrPt2.Name = "textBox_TicketNrPt2";
            this.textBox_TicketNrPt2.TextChanged += new System.EventHandler(this.TextBox_TicketNrPt2_TextChanged);
            // 
            // textBox_TicketNrPt1
            // 
            resources.ApplyResources(this.textBox_TicketNrPt1, "textBox_TicketNrPt1");
            this.textBox_TicketNrPt1.Name = "textBox_TicketNrPt1";
            this.textBox_TicketNrPt1.TextChanged += new System.EventHandler(this.TextBox_TicketNrPt1_TextChanged);
            // 
            // label_T2_NewTicket
            // 
            resources.ApplyResources(this.label_T2_NewTicket, "label_T2_NewTicket");
            this.label_T2_NewTicket.Name = "label_T2_NewTicket";
            // 
            // button_AddTicket
            // 
            resources.ApplyResources(this.button_AddTicket, "button_AddTicket");
            this.button_AddTicket.Name = "button_AddTicket";
            this.button_AddTicket.UseVisualStyleBackColor = true;
            this.button_AddTicket.Click += new System.EventHandler(this.Button_AddTicket_Click);
            // 
            // btn_reloadTicket
            // 
            resources.ApplyResources(this.btn_reloadTicket, "btn_reloadTicket");
            this.btn_reloadTicket.Name = "btn_reloadTicket";
            this.btn_reloadTicket.UseVisualStyleBackColor = true;
            this.btn_reloadTicket.Click += new System.EventHandler(this.Btn_reloadTicket_Click);
            // 
            // cB_TicketList
            // 
            resources.ApplyResources(this.cB_TicketList, "cB_TicketList");
            this.cB_TicketList.FormattingEnabled = true;
            this.cB_TicketList.Name = "cB_TicketList";
            this.cB_TicketList.SelectedIndexChanged += new System.EventHandler(this.CB_TicketList_SelectedIndexChanged);
            // 
            // label_T2_Ticket_List
            // 
            resources.ApplyResources(this.label_T2_Ticket_List, "label_T2_Ticket_List");
            this.label_T2_Ticket_List.Name = "label_T2_Ticket_List";
            // 
            // tab_Config
            // 
            this.tab_Config.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tab_Config.Controls.Add(this.groupBox_Network);
            this.tab_Config.Controls.Add(this.panel5);
            this.tab_Config.Controls.Add(this.splitter3);
            resources.ApplyResources(this.tab_Config, "tab_Config");
            this.tab_Config.Name = "tab_Config";
            // 
            // groupBox_Network
            // 
            resources.ApplyResources(this.groupBox_Network, "groupBox_Network");
            this.groupBox_Network.Controls.Add(this.infoIconTab3);
            this.groupBox_Network.Controls.Add(this.label_T3_ServerList);
            this.groupBox_Network.Controls.Add(this.config_list_of_servers);
            this.groupBox_Network.Controls.Add(this.button_Add_Server);
            this.groupBox_Network.Controls.Add(this.config_status_license_server);
            this.groupBox_Network.Controls.Add(this.label_T3_Serverstatus);
            this.groupBox_Network.Controls.Add(this.label5);
            this.groupBox_Network.Controls.Add(this.label4);
            this.groupBox_Network.Controls.Add(this.label_T3_Servername);
            this.groupBox_Network.Controls.Add(this.tB_RemoteServerList);
            this.groupBox_Network.Name = "groupBox_Network";
            this.groupBox_Network.TabStop = false;
            // 
            // infoIconTab3
            // 
            resources.ApplyResources(this.infoIconTab3, "infoIconTab3");
            this.infoIconTab3.Name = "infoIconTab3";
            this.infoIconTab3.TabStop = false;
            // 
            // label_T3_ServerList
            // 
            resources.ApplyResources(this.label_T3_ServerList, "label_T3_ServerList");
            this.label_T3_ServerList.Name = "label_T3_ServerList";
            // 
            // config_list_of_servers
            // 
            resources.ApplyResources(this.config_list_of_servers, "config_list_of_servers");
            this.config_list_of_servers.Name = "config_list_of_servers";
            // 
            // button_Add_Server
            // 
            resources.ApplyResources(this.button_Add_Server, "button_Add_Server");
            this.button_Add_Server.Name = "button_Add_Server";
            this.button_Add_Server.UseVisualStyleBackColor = true;
            this.button_Add_Server.Click += new System.EventHandler(this.Button_Add_Server_Click);
            // 
            // config_status_license_server
            // 
            resources.ApplyResources(this.config_status_license_server, "config_status_license_server");
            this.config_status_license_server.Name = "config_status_license_server";
            // 
            // label_T3_Serverstatus
            // 
            resources.ApplyResources(this.label_T3_Serverstatus, "label_T3_Serverstatus");
            this.label_T3_Serverstatus.Name = "label_T3_Serverstatus";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label_T3_Servername
            // 
            resources.ApplyResources(this.label_T3_Servername, "label_T3_Servername");
            this.label_T3_Servername.Name = "label_T3_Servername";
            // 
            // tB_RemoteServerList
            // 
            resources.ApplyResources(this.tB_RemoteServerList, "tB_RemoteServerList");
            this.tB_RemoteServerList.Name = "tB_RemoteServerList";
            // 
            // panel5
            // 
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // splitter3
            // 
            resources.ApplyResources(this.splitter3, "splitter3");
            this.splitter3.Name = "splitter3";
            this.splitter3.TabStop = false;
            // 
            // tab_About
            // 
            this.tab_About.BackColor = System.Drawing.Color.WhiteSmoke;
            this.tab_About.Controls.Add(this.label_T4_Version);
            this.tab_About.Controls.Add(this.label_T4_Copyright);
            this.tab_About.Controls.Add(this.label_T4_Product);
            resources.ApplyResources(this.tab_About, "tab_About");
            this.tab_About.Name = "tab_About";
            // 
            // label_T4_Version
            // 
            resources.ApplyResources(this.label_T4_Version, "label_T4_Version");
            this.label_T4_Version.Name = "label_T4_Version";
            // 
            // label_T4_Copyright
            // 
            resources.ApplyResources(this.label_T4_Copyright, "label_T4_Copyright");
            this.label_T4_Copyright.Name = "label_T4_Copyright";
            // 
            // label_T4_Product
            // 
            resources.ApplyResources(this.label_T4_Product, "label_T4_Product");
            this.label_T4_Product.Name = "label_T4_Product";
            // 
            // timer_splash
            // 
            this.timer_splash.Enabled = true;
            this.timer_splash.Interval = 3000;
            this.timer_splash.Tick += new System.EventHandler(this.Timer_splash_Tick);
            // 
            // timer_tab2delay
            // 
            this.timer_tab2delay.Interval = 50;
            this.timer_tab2delay.Tick += new System.EventHandler(this.timer_tab2delay_Tick);
            // 
            // Main_Form
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControlBar);
            this.Controls.Add(this.statusStrip1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Main_Form";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Main_Form_FormClosing);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.tabControlBar.ResumeLayout(false);
            this.tab_DongleLServer.ResumeLayout(false);
            this.panel_T1_NoDongleFound.ResumeLayout(false);
            this.panel_T1_NoDongleFound.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.tab_ActivationCode.ResumeLayout(false);
            this.panel_Placeholder.ResumeLayout(false);
            this.panel_Quelle.ResumeLayout(false);
            this.panel_Quelle.PerformLayout();
            this.panel_Ziel.ResumeLayout(false);
            this.panel_Ziel.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.tab_Config.ResumeLayout(false);
            this.groupBox_Network.ResumeLayout(false);
            this.groupBox_Network.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.infoIconTab3)).EndInit();
            this.tab_About.ResumeLayout(false);
            this.tab_About.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel1;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel2;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel3;
        private System.Windows.Forms.TabControl tabControlBar;
        private System.Windows.Forms.TabPage tab_DongleLServer;
        private System.Windows.Forms.TabPage tab_ActivationCode;
        private System.Windows.Forms.TabPage tab_Config;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button B_Refresh_CmContainer;
        private System.Windows.Forms.Button button_reloadServerContent;
        private System.Windows.Forms.CheckBox cB_showExpired;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView lView_ServerContent;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.Panel panel_Ziel;
        private System.Windows.Forms.Button btn_ActivateTicket;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Label label_Destination_Containers;
        private System.Windows.Forms.Label label_T2_Ticket_List;
        private System.Windows.Forms.ComboBox DropDown_CmContainer;
        private System.Windows.Forms.Button button_AddTicket;
        private System.Windows.Forms.Button btn_reloadTicket;
        private System.Windows.Forms.ComboBox DropDown_Destination;
        private System.Windows.Forms.ComboBox cB_TicketList;
        private System.Windows.Forms.ListView lView_TicketItems;
        private System.Windows.Forms.ColumnHeader columnHeader9;
        private System.Windows.Forms.ColumnHeader columnHeader10;
        private System.Windows.Forms.ColumnHeader columnHeader11;
        private System.Windows.Forms.ColumnHeader columnHeader12;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox tB_RemoteServerList;
        private System.Windows.Forms.Label label_T3_Servername;
        private System.Windows.Forms.Splitter splitter3;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.GroupBox groupBox_Network;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox textBox_TicketNrPt3;
        private System.Windows.Forms.TextBox textBox_TicketNrPt2;
        private System.Windows.Forms.TextBox textBox_TicketNrPt1;
        private System.Windows.Forms.Label label_T2_NewTicket;
        private System.Windows.Forms.TextBox textBox_TicketNrPt5;
        private System.Windows.Forms.TextBox textBox_TicketNrPt4;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Panel panel_Quelle;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Button btn_DeactivateTicket;
        private System.Windows.Forms.ComboBox DropDown_Source;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Panel panel_Placeholder;
        private System.Windows.Forms.Panel panel_Placeholder2;
        private System.Windows.Forms.Timer timer_splash;
        private System.Windows.Forms.Button button_RefreshDestinationList;
        private System.Windows.Forms.Label config_status_license_server;
        private System.Windows.Forms.Label label_T3_Serverstatus;
        private System.Windows.Forms.Label label_T3_ServerList;
        private System.Windows.Forms.Label config_list_of_servers;
        private System.Windows.Forms.Button button_Add_Server;
        private System.Windows.Forms.ToolTip toolTip_ServerInfo;
        private System.Windows.Forms.Panel panel_T1_NoDongleFound;
        private System.Windows.Forms.Label label_T1_NoDongleFound;
        private System.Windows.Forms.Label label_AmountContainers;
        private System.Windows.Forms.Button button_Refresh_Source;
        private System.Windows.Forms.ComboBox DropDown_ContainerTypes;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btn_RefreshCmConTypes;
        private System.Windows.Forms.Label label_TicketStatus;
        private System.Windows.Forms.Button btn_TicketContent;
        private System.Windows.Forms.Button btn_Update;
        private System.Windows.Forms.Timer timer_tab2delay;
        private System.Windows.Forms.PictureBox infoIconTab3;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.ColumnHeader columnHeader7;
        private System.Windows.Forms.TabPage tab_About;
        private System.Windows.Forms.Label label_T4_Version;
        private System.Windows.Forms.Label label_T4_Copyright;
        private System.Windows.Forms.Label label_T4_Product;
        private System.Windows.Forms.ColumnHeader columnHeader8;
        private System.Windows.Forms.ColumnHeader columnHeader13;
    }
}
