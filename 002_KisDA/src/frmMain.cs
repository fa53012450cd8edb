using System;
using System.Linq;
using System.Windows.Forms;


using System.Net;
using System.IO;

using System.Diagnostics;


namespace KisDA
{
    public partial class frmMain : Form
    {
        public static string _appPath;

        double meter2inch = 39.37007874; // meter to inch
        double kmh2mph = 0.62137119224;  // km/h to mile/h
        double kg2lb = 2.2046226218;  // kg to lb

        public frmMain()
        {
            InitializeComponent();
        }

        private void btnArcSingleDay_Click(object sender, EventArgs e)
        {
            string s;
            DateTime dt;
            bool emptyData;

            // 1. first, check if the entered archiving day is in correct date format
            bool res = DateTime.TryParse(txtArcDate.Text, out dt);
            if (!res)
            {
                s = "Incorrect string format of the Archiving Date. Please enter a correct date and try again.";
                utility.logwrite("\t" + s + "\r\n");
                MessageBox.Show(s, "User Entry Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // 2. check if the day is today or past
            res = (dt >= DateTime.Today);
            if (res)
            {
                s = "Archiving date cannot be greater than or equal to today! Please enter another date and try again.";
                utility.logwrite("\t" + s + "\r\n");
                MessageBox.Show(s, "User Entry Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // Now ready to do the download and archiving
            // 0. update setting.xml
            utility.ini3.WriteString("Parameters", "arcDate", txtArcDate.Text);

            // 1. log_write
            s = "\t**** Downloading: " + txtArcDate.Text + " data ****\r\n";
            utility.logwrite(s);
            txt1.Text += s;

            // 2. archive single day
            try
            {
                archSingleDay(dt, out emptyData);
            }
            catch (Exception ex)
            {
                s = "Exception Message: " + ex.Message;
                MessageBox.Show(s, "I/O Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // reort success or failure
            s = "\tTask Finished at: " + DateTime.Today.ToShortDateString() + "  " + DateTime.Now.ToLongTimeString() + "\r\n";
            utility.logwrite(s);
            txt1.Text += s;

            if (emptyData)
            {
                s = "\tNo data available for the selected date, i.e., empty data file.\r\n";
                utility.logwrite(s);
                txt1.Text += s;
            }

            String rawfolder = utility.ini3.GetString("Path", "rawSiteFolder", "");
            s = "\tFile Saved at: " + rawfolder + "\r\n";
            utility.logwrite(s);
            txt1.Text += s;


            s = "Downloading of " + txtArcDate.Text + " WIM data completed!";
            if (emptyData)
                s += " But data is empty, i.e. no data available.";

            MessageBox.Show(s, "Message to user", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

            // Last: increment date by one
            dt = dt.AddDays(1);
            txtArcDate.Text = dt.ToString("d");
            utility.ini3.WriteString("Parameters", "arcDate", dt.ToString("d"));
        }


        private void archSingleDay(DateTime archivingDate, out bool emptyData)
        {
            int siteID = int.Parse(utility.ini3.GetString("Site", "siteID", ""));
            string rawfolder = utility.ini3.GetString("Path", "rawSiteFolder", "");
            string siteIP = "http://" + utility.ini3.GetString("Site", "dlIP", "");
            string username = utility.ini3.GetString("Site", "dlUsername", "");
            string pwd = utility.ini3.GetString("Site", "dlPassword", "");

            string webRequestPath = "";
            string StringArchDate = String.Format("{0:yyyy-MM-dd}", archivingDate);

            frmProgress frmp = new frmProgress();

            // Configure Progress bar
            frmp.lbl.Text = "Downloading " + String.Format("{0:d}", archivingDate) + " data ... ";
            frmp.progressBar1.Minimum = 0;
            frmp.progressBar1.Maximum = 24;
            frmp.Show();
            Application.DoEvents();

            // output csv file 
            string archivingCsvFilename = String.Format("{0:yyyyMMdd}.{1:D3}.kis", archivingDate, siteID);
            var swDLCsv = new StreamWriter(rawfolder + "\\" + archivingCsvFilename, false);

            // write header
            String header = getRawCsvHeader();
            swDLCsv.WriteLine(header);

            // declare variables used in a loop - DIGEST VERSION
            txt1.Text += "\tHr: ";

            // assume that emptydata csv file
            emptyData = true;
            bool emptyHourlydata;

            // the output file and the progress window are closed even when a download fails
            try
            {
                for (int i = 0; i < 24; i++)
                {
                    if (i == 23)
                        webRequestPath = string.Format("/export/stge{0}%20{1:D2}:00:00.stle{2}%20{3:D2}:59:59/-h", StringArchDate, i, StringArchDate, i);
                    else
                        webRequestPath = string.Format("/export/stge{0}%20{1:D2}:00:00.stlt{2}%20{3:D2}:00:00/-h", StringArchDate, i, StringArchDate, i + 1);

                    txt1.Text += i.ToString() + ",";
                    Application.DoEvents();

                    // Direct GET from the website
                    Uri geturi = new Uri(siteIP + webRequestPath);
                    DigestClient.DigestHttpWebRequest request = new DigestClient.DigestHttpWebRequest(username, pwd);
                    request.Method = "GET";
                    HttpWebResponse response = request.GetResponse(geturi);

                    Stream StreamResponse = response.GetResponseStream();
                    StreamReader SReader = new StreamReader(StreamResponse);

                    string DLrawdataPath = _appPath + "\\DLrawdata" + i.ToString() + ".txt";

                    // save as a text file
                    StreamWriter SW = new StreamWriter(DLrawdataPath);
                    SW.Write(SReader.ReadToEnd());
                    SW.Close();
                    SReader.Close();

                    // Process and section downloaded data
                    hourlyProcessing(DLrawdataPath, swDLCsv, out emptyHourlydata);

                    // if there is one hour data avaiable, then emptyData = false (no more emptyData)
                    if (!emptyHourlydata)
                        emptyData = false;

                    // increment progress bar
                    frmp.progressBar1.Value = i + 1;
                }

                txt1.Text += "\r\n"; // End
            }
            finally
            {
                frmp.Close();
                swDLCsv.Close();
            }
        }


        private void hourlyProcessing(string DLrawdataPath, StreamWriter swDLCsv, out bool Empty)
        {
            // read the downloaded lines from the last one backwards
            var lines = File.ReadAllLines(DLrawdataPath).Reverse();

            int vehCnt = 0;  // count the valid vehicle number
            string s = "";

            foreach (var item in lines)
            {
                // split each line by comma delimiter
                string[] subitem = item.Split(',');

                // only takes rows starting with numeric; stop at the first empty or text row
                if (IsNumeric(subitem[0]))
                {
                    s = subitem[0] + ",";  // save only the first value, vehID
                    s = s + subitem[4].Split(' ')[1].Split('.')[0] + ",";  // save Starttime
                    s = s + subitem[4].Split(' ')[1].Split('.')[1] + ",";  // save millisec
                    s = s + subitem[5] + ",";  // save laneID
                    string errcode = utility.getErrorWarnCodeString(subitem[6], subitem[8]);
                    s = s + errcode + ",";  // save ErrWarning codes
                    s = s + subitem[13] + ",";  // save MoveStatus
                    s = s + subitem[14] + ",";  // save FrontToFront
                    s = s + subitem[15] + ",";  // save BackToFront
                    s = s + subitem[16] + ",";  // save Duration

                    string temp = subitem[17];  // save VehLengh
                    if (subitem[26] == "m")
                    {
                        double vlenInch = Convert.ToDouble(temp); vlenInch *= meter2inch;
                        s = s + vlenInch.ToString("F0") + ",";
                    }
                    else
                        s = s + temp + ",";

                    temp = subitem[18];  // save GVW
                    if (subitem[24] == "kg")
                    {
                        double GVWlb = Convert.ToDouble(temp); GVWlb *= kg2lb;
                        s = s + GVWlb.ToString("F0") + ",";
                    }
                    else
                        s = s + temp + ",";

                    temp = subitem[21];  // save Speed
                    if (subitem[25] == "km/h")
                    {
                        double sMPH = Convert.ToDouble(temp); sMPH *= kmh2mph;
                        s = s + sMPH.ToString("F1") + ",";
                    }
                    else
                        s = s + temp + ",";

                    s = s + subitem[23] + ",";  // save axle count

                    // now  do axle counts
                    int nAxle = Convert.ToInt32(subitem[23]);
                    if (nAxle > 13) // maximum 13
                        nAxle = 13;

                    string temp1, temp2;
                    for (int i = 0; i < nAxle; i++)
                    {
                        temp1 = subitem[27 + i * 8 + 4]; // save AxleWgt
                        temp2 = subitem[27 + i * 8 + 5];  // save AxWgt
                        if (subitem[24] == "kg")
                        {
                            double w1 = Convert.ToDouble(temp1); double w2 = Convert.ToDouble(temp2);
                            w1 *= kg2lb; w2 *= kg2lb;
                            s = s + w1.ToString("F0") + ","; s = s + w2.ToString("F0") + ",";
                        }
                        else
                        {
                            s = s + temp1 + ","; s = s + temp2 + ",";
                        }

                        temp1 = subitem[27 + i * 8 + 7];  // save axD
                        if (subitem[26] == "m")
                        {
                            double ax_d_in = Convert.ToDouble(temp1); ax_d_in *= meter2inch;
                            s = s + ax_d_in.ToString("F0") + ",";
                        }
                        else
                            s = s + temp1 + ",";
                    }

                    // fill the 13 remaining axle columns with empty "," strings.
                    int n = 13 - nAxle;
                    if (n > 0)
                    {
                        for (int i = 0; i < n; i++)
                        {
                            s += ",,,";
                        }
                    }

                    // Delete the last "," necessary otherwise another 9 columns, whose values are 13 and 14, will be generated from Access TableAddin import
                    s = s.Substring(0, s.Length - 1);

                    swDLCsv.WriteLine(s);
                    vehCnt++;

                }
                else
                    break;

            }


            // determine if hourly data is empty
            if (vehCnt == 0)
                Empty = true;
            else
                Empty = false;

        }



        String getRawCsvHeader()
        {
            String s = "VehID,StartTime,Millisec,LaneNo,ErrWarning,MoveStatus,FrontToFront,BackToFront,Duration,";
            s += "VehLength(in),GVW(lb),Speed(mph),AxleCount,";
            s += "AxLW1(lb),AxRW1(lb),AxD1(in)";

            for (int i = 2; i < 14; i++)
            {
                s += string.Format(",AxLW{0},AxRW{1},AxD{2}", i, i, i);
            }
            return s;
        }



        public bool IsNumeric(string input)
        {
            int test;
            return int.TryParse(input, out test);
        }

        private void settingsToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            frmSettings fs = new frmSettings();
            fs.ShowDialog();
        }

        private void frmMain_Load(object sender, EventArgs e)
        {
            this.Text += " V1.2, Nov 28, 2016";

            // Check if this program was runned from command line
            String[] CLargs = Environment.GetCommandLineArgs();

            if (CLargs.Count() == 1)
            {
                // Manual run - no command line argument; only the next archiving date is prepared
                String s = "Manual run at: " + DateTime.Today.ToLongDateString() + "  ";
                s += DateTime.Now.ToLongTimeString() + "\r\n";
                utility.logwrite(s);
                txt1.Text = s;


                String lastArcDtStr = utility.ini3.GetString("Parameters", "lastArcDate", "");
                DateTime lastArcDt;

                bool res = DateTime.TryParse(lastArcDtStr, out lastArcDt);
                if (!res)
                {
                    // set to yesterday's date if no valid lastArcDt exists
                    lastArcDt = DateTime.Today.AddDays(-1);
                    txtArcDate.Text = lastArcDt.ToString("d");
                }
                else
                {
                    lastArcDt = lastArcDt.AddDays(1);
                    txtArcDate.Text = lastArcDt.ToString("d");
                }
            }
            else
            {
                if (CLargs[1] == "-auto")
                {
                    // Scheduled run - this does not require to proceed a startup windows with a button click. 
                    // just automatically does multiple day archiving after bueing closed the program earlier. 
                    // so, caller such as batchfile must include (-auto) to kick-start automatically to archive multiple days in sequence until today.
                    String s = "Scheduled run at: " + DateTime.Today.ToLongDateString() + "  ";
                    s += DateTime.Now.ToLongTimeString() + "\r\n";
                    utility.logwrite(s);
                    autorun();


                    // report
                    String rawfolder = utility.ini3.GetString("Path", "rawSiteFolder", "");
                    s = "\tFile Saved at: " + rawfolder + "\r\n";
                    utility.logwrite(s);

                    // quit
                    this.Close();
                    Application.Exit();
                }
                else
                {
                    // should not come here because called by any arguments other than "-auto".
                    // just save nothing, and quit.
                    String s = "Scheduled run at: " + DateTime.Today.ToLongDateString() + "  ";
                    s += DateTime.Now.ToLongTimeString() + "\r\n";
                    s += "However, unknown command line argument was received: " + CLargs[1] + " Exitting...\r\n";
                    utility.logwrite(s);
                    txt1.Text = s;

                    // quit
                    this.Close();
                    Application.Exit();
                }

            }


        }

        private void viewLogToolStripMenuItem_Click(object sender, EventArgs e)
        {
            utility.showLogfile();
        }

        private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void btnArc10Days_Click(object sender, EventArgs e)
        {
            string s;
            DateTime dt;

            // 1. first, check if the entered archiving day is in correct date format
            bool res = DateTime.TryParse(txtArcDate.Text, out dt);
            if (!res)
            {
                s = "Incorrect string format of the Archiving Date. Please enter a correct date and try again.";
                utility.logwrite("\t" + s + "\r\n");
                MessageBox.Show(s, "User Entry Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            utility.logwrite("*****Archiving 10 days from " + dt.ToString("d") + "****\r\n");

            for (int i = 0; i < 10; i++)
            {
                // 2. check if the day is today or future
                res = (dt >= DateTime.Today);
                if (res)
                {
                    //  Exit the loop once archiving day being equal or greater than today
                    s = "\tArchiving date must be one day less than today! The 10 day archiving is automatically stopped by this day limit.\r\n";
                    utility.logwrite(s);
                    txt1.Text += s;
                    break;
                }

                // 3. Download and archive for that day
                s = "\t***Downloading: " + dt.ToString("d") + " data***\r\n";
                utility.logwrite(s);
                txt1.Text += s;

                bool emptyData;

                // download and archive for that day
                try
                {
                    archSingleDay(dt, out emptyData);
                }
                catch (Exception ex)
                {
                    s = "Exception Message: " + ex.Message;
                    MessageBox.Show(s, "I/O Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }

                // reort success or failure
                s = "\tTask Finished at: " + DateTime.Today.ToShortDateString() + "  " + DateTime.Now.ToLongTimeString() + "\r\n";
                utility.logwrite(s);
                txt1.Text += s;

                if (emptyData)
                {
                    s = "\tNo data available for the selected date, i.e., empty data file.\r\n";
                    utility.logwrite(s);
                    txt1.Text += s;
                }
                // Force the scrolling to bottom
                txt1.SelectionStart = txt1.Text.Length;
                txt1.ScrollToCaret();
                // force refresh so the log window will update (because GetResponse take some time)
                txt1.Refresh();
                Application.DoEvents();

                // Increment archive day by one

                dt = dt.AddDays(1);
                txtArcDate.Text = dt.ToString("d");


            }

            // all down, then log and show message
            // save the current date in setting.xml for next continuation (now set the setting button click for parameter setting)
            utility.ini3.WriteString("Parameters", "arcDate", txtArcDate.Text);

            s = "Downloading of 10 days of WIM data completed!";
            utility.logwrite("\t" + s + "\r\n");
            MessageBox.Show(s, "Message to user", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        private void txt1_TextChanged(object sender, EventArgs e)
        {
            txt1.SelectionStart = txt1.Text.Length;
            txt1.ScrollToCaret();
        }

        private void btnAutoRun_Click(object sender, EventArgs e)
        {
            autorun();
        }

        private void autorun()
        {
            String log;
            DateTime dtLastArc, dtArc;

            try
            {
                String lastArcDate = utility.ini3.GetString("Parameters", "lastArcDate", "");
                dtLastArc = DateTime.Parse(lastArcDate);
            }
            catch (Exception ex)
            {
                log = "Exception Message: " + ex.Message + "\r\n";
                log += "Conversion to Date from the string retrieved from Setting.xml failed.";
                utility.logwrite("\t" + log + "\r\n");
                return;
            }


            // Now start downloading from the next day of lastArchivingDate
            log = "\t--->Last Archived Date: " + dtLastArc.ToString("d") + "\r\n";
            txt1.Text += log;

            dtArc = dtLastArc.AddDays(1);
            // Now show the first archiving date
            txtArcDate.Text = dtArc.ToString("d");

            utility.logwrite("****Auto run archiving from " + dtArc.ToString("d") + "****\r\n");
            txt1.Text += "\t****Auto run archiving from " + dtArc.ToString("d") + "****\r\n";

            utility.logwrite(log);

            while (true)
            {
                // Don't archive Today and the future!
                if (dtArc >= DateTime.Today)
                {
                    log = "\t---->No more date to archive! The current archiving was automatically stopped by this date limit.\r\n\r\n";
                    utility.logwrite(log);
                    txt1.Text += log;
                    break;
                }

                // 3. Download and archive for that day
                log = "\t***Downloading: " + dtArc.ToString("d") + " data***\r\n";
                utility.logwrite(log);
                txt1.Text += log;

                bool emptyData;

                // download and archive for that day
                try
                {
                    archSingleDay(dtArc, out emptyData);
                }
                catch (Exception ex)
                {
                    log = "Exception Message: " + ex.Message;
                    utility.logwrite(log);
                    return;
                }

                // reort success or failure
                log = "\tTask Finished at: " + DateTime.Today.ToShortDateString() + "  " + DateTime.Now.ToLongTimeString() + "\r\n";
                utility.logwrite(log);
                txt1.Text += log;

                if (emptyData)
                {
                    log = "\tNo data available for the selected date, i.e., empty data file.\r\n";
                    utility.logwrite(log);
                    txt1.Text += log;
                }

                // Force the scrolling to bottom
                txt1.SelectionStart = txt1.Text.Length;
                txt1.ScrollToCaret();

                // force refresh so the log window will update (because GetResponse take some time)
                txt1.Refresh();
                Application.DoEvents();


                // save the current date in setting.xml instantly because the program may exit by unhandled exception reason
                utility.ini3.WriteString("Parameters", "lastArcDate", dtArc.ToString("d"));

                // Increment archiving date after done with a single day
                dtArc = dtArc.AddDays(1);
                txtArcDate.Text = dtArc.ToString("d");
            }


            // all down
            // save the current date in setting.xml for next continuation (now set the setting button click for parameter setting)
            utility.ini3.WriteString("Parameters", "arcDate", txtArcDate.Text);
        }


    }
}
