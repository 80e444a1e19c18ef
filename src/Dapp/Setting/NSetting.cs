/*
 * Keeps a sorted map of named string settings and moves it between an XML file, WPF control trees
 * and JSON text. SetFile must run before any file operation, since Load, Save and their helpers
 * build paths and XML names from what it stores. Load fills the map from the file, or from its
 * backup copy. SyncToUI pushes values into controls whose Name matches a key, and SyncFromUI reads
 * them back, but only after SyncToUI has run once. Save moves the old file to the backup name,
 * writes an empty root, then appends one item per entry.
 */
using System;
using System.IO;
using System.Windows;
using System.Xml;
using System.Windows.Controls;
using System.Collections.Generic;
using BSXrayControls;
using Fensarex.Error;

namespace Dapp.Setting
{
    public class NSetting
    {
        /// <summary>
        /// Holds the path given to the last SetFile call, and an empty string before any call.
        /// </summary>
        public string ConfigFile
        {
            get
            {
                return this.configFile;
            }
        }

        /// <summary>
        /// 更新设置数据
        /// </summary>
        /// <param name="name">配置项</param>
        /// <param name="value">配置值</param>
        /// <returns>返回码</returns>
        public int ModifySDContent(string name, string value)
        {
            // The indexer adds the key when it is absent and replaces it otherwise, so this always
            // succeeds and returns 0. A new key also makes controls with that Name take part in
            // later UI syncs, since those skip names that are not keys.
            this.sd[name] = value;

            return 0;
        }

        /// <summary>
        /// Set only at the end of SyncToUI, so SyncFromUI does nothing until the controls have been
        /// filled from the map at least once. This keeps unfilled default control values from
        /// overwriting loaded settings.
        /// </summary>
        private bool bSyncedToUI = false;
        /// <summary>
        /// UI向中间层更新数据
        /// </summary>
        /// <param name="container">UI控件</param>
        public void SyncFromUI(Panel container)
        {
            if (false == bSyncedToUI)
            {
                return;
            }

            // Walks the tree depth first, recursing into nested panels. Controls are matched by
            // their exact runtime type name, so a subclass of TextBox, for example, falls to the
            // default case and is skipped.
            foreach (var child in container.Children)
            {
                if (child != null)
                {
                    if (child is Panel)
                    {
                        SyncFromUI(child as Panel);
                    }
                    else if (child is Control)
                    {
                        switch (child.GetType().Name)
                        {
                            case "TextBox":
                                {
                                    // continue here moves on to the next child of the loop. Only
                                    // names already in the map are updated, so this case never
                                    // adds a key.
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    this.sd[(child as Control).Name] = (child as TextBox).Text;
                                }
                                break;
                            case "AutoButton":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    this.sd[(child as Control).Name] = (child as AutoButton).ValueText;
                                }
                                break;
                            case "CheckBox":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    if ((child as CheckBox).IsChecked == true)
                                    {
                                        // "Yes" or "No" is stored, since SyncToUI checks a box
                                        // only for "Yes".
                                        this.sd[(child as Control).Name] = "Yes";
                                    }
                                    else
                                    {
                                        this.sd[(child as Control).Name] = "No";
                                    }
                                }
                                break;
                            case "RadioButton":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    if ((child as RadioButton).IsChecked == true)
                                    {
                                        this.sd[(child as Control).Name] = "Yes";
                                    }
                                    else
                                    {
                                        this.sd[(child as Control).Name] = "No";
                                    }
                                }
                                break;
                            case "ListBox":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    // The selected position is stored as decimal text, for example
                                    // "2", or "-1" when nothing is selected. SyncToUI parses this
                                    // text back with int.Parse.
                                    this.sd[(child as Control).Name] = (child as ListBox).SelectedIndex.ToString();
                                }
                                break;
                            case "ComboBox":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    this.sd[(child as Control).Name] = (child as ComboBox).SelectedIndex.ToString();
                                }
                                break;
                            case "GroupBox":
                                {
                                    // The GroupBox content is synced first. Unlike the other
                                    // cases, the header text is then stored under the box's name
                                    // even when that key is new, as long as both the name and the
                                    // header text are non-empty.
                                    if ((child as GroupBox).Content is Panel)
                                    {
                                        SyncFromUI((child as GroupBox).Content as Panel);// 以上次Panel
                                    }

                                    string key = (child as Control).Name;
                                    string value = (child as GroupBox).Header.ToString();
                                    if (!String.IsNullOrEmpty(key) && !String.IsNullOrEmpty(value))
                                    {
                                        this.sd[key] = value;
                                    }

                                }
                                break;
                            default:
                                break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores the file path and the XML names used by Load and Save: the root element, the
        /// per-item element, and the child elements that hold each key and value.
        /// </summary>
        public void SetFile(string filename, string xmlParentNodeName, string xmlElment, string xmlKey, string xmlvalue)
        {
            this.configFile = filename;
            this.configParentNodeName = xmlParentNodeName;
            this.configElement = xmlElment;
            this.configKey = xmlKey;
            this.configValue = xmlvalue;
        }

        /// <summary>
        /// With these defaults a file has the form
        /// &lt;Settings&gt;&lt;SetItem&gt;&lt;Name&gt;k&lt;/Name&gt;&lt;Value&gt;v&lt;/Value&gt;&lt;/SetItem&gt;…&lt;/Settings&gt;.
        /// </summary>
        public void SetFile(string filename)
        {
            this.configFile = filename;
            this.configParentNodeName = "Settings";
            this.configElement = "SetItem";
            this.configKey = "Name";
            this.configValue = "Value";
            this.configTBRangeMin = "Min";
            this.configTBRangeMax = "Max";
        }

        /// <summary>
        /// 从文件读取
        /// </summary>
        /// <returns>返回码</returns>
        public int Load()
        {
            // Stays SUCCESS unless one of the catch blocks below replaces it.
            RCode rc = ECode.SUCCESS;
            try
            {
                // The backup file is read only when the main file fails to load, or when it holds
                // only its empty root, as a save that stopped before its items were written leaves
                // it, and a backup exists.
                bool mainfile_loaded = false;
                XmlDocument doc = null;

                try
                {
                    doc = new XmlDocument();
                    // With no resolver, the parser fetches no external DTDs or entities referenced
                    // by the file.
                    doc.XmlResolver = null;
                    doc.Load(this.configFile);
                    // Example: if the main file is "<Settings/>" and "path.bkp" exists, this is
                    // false and the backup is read. An empty main file is accepted only when no
                    // backup exists.
                    mainfile_loaded = doc.DocumentElement.HasChildNodes || !File.Exists(this.configFile + this.bkpSuffix);
                }
                catch (Exception e)
                {
                    // The error is logged and not rethrown, so mainfile_loaded stays false and the
                    // backup is tried next.
                    this.logger.error("Load config file(" + this.configFile + ") failed, continue to load backup file " + e.Message);
                }

                if (!mainfile_loaded)
                {
                    try
                    {
                        doc = new XmlDocument();
                        doc.XmlResolver = null;
                        // The backup path is the full config path with ".bkp" appended, for
                        // example "set.xml" becomes "set.xml.bkp".
                        doc.Load(this.configFile + this.bkpSuffix);

                    }
                    catch (Exception e)
                    {
                        this.logger.error("Load config file(" + this.configFile + this.bkpSuffix + ") failed too, return error " + e.Message);
                        rc = ECode.READ_SETTING_ERROR;
                        // This returns before the map is cleared, so a failed load of both files
                        // leaves the previously loaded values in place.
                        return rc;
                    }
                }
                // The map is cleared only after a document has parsed. An exception thrown later
                // in the loop leaves the map partly filled, and the outer catch then returns
                // READ_SETTING_ERROR.
                this.sd.Clear();

                string strConfigItemName = string.Empty;
                string strConfigITemValue = string.Empty;

                // The root is selected by the configured name; a root with another name gives null
                // here, which ends in the outer catch. Each child node must contain both the key
                // element and the value element, or the null result throws.
                foreach (XmlNode childnode in doc.SelectSingleNode(configParentNodeName).ChildNodes)
                {
                    XmlElement eleKey = (XmlElement)childnode.SelectSingleNode(configKey);
                    XmlElement eleValue = (XmlElement)childnode.SelectSingleNode(configValue);

                    // The key is trimmed but the value is kept as written. Items with blank keys
                    // are ignored, and for duplicate keys the first value wins while later ones
                    // are only logged.
                    strConfigItemName = eleKey.InnerText.Trim();
                    strConfigITemValue = eleValue.InnerText;

                    if (string.Empty != strConfigItemName)
                    {
                        if (!this.sd.ContainsKey(strConfigItemName))
                        {
                            this.sd.Add(strConfigItemName, strConfigITemValue);
                        }
                        else
                        {
                            this.logger.error(eleKey.InnerText + " already exists in " + this.configFile);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure not caught above, such as a missing root or a missing item element,
                // is logged with its stack trace and reported as READ_SETTING_ERROR.
                this.logger.error(e.Message);
                this.logger.error(e.StackTrace);
                rc = ECode.READ_SETTING_ERROR;
            }
            return rc;
        }

        /// <summary>
        /// 回写文件
        /// </summary>
        public void Save()
        {
            // The order matters: CreateXML moves the current file to the backup and writes an
            // empty root, then InsertRecord fills it. A run that stops between the two leaves an
            // empty root, and Load then falls back to the backup.
            this.CreateXML();// 生成空的目标文件
            this.InsertRecord();// 将数据插入目标XML文件
        }

        /// <summary>
        /// 中间层向UI更新数据
        /// </summary>
        /// <param name="container">UI控件</param>
        public void SyncToUI(Panel container)
        {
            // Uses the same depth-first walk and exact type-name matching as SyncFromUI, but
            // copies values from the map into the controls.
            foreach (var child in container.Children)
            {
                if (child != null)
                {
                    if (child is Panel)
                    {
                        SyncToUI(child as Panel);
                    }
                    else if (child is Control)
                    {
                        switch (child.GetType().Name)
                        {
                            case "TextBox":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    (child as TextBox).Text = this.sd[(child as Control).Name].ToString();
                                }
                                break;
                            case "CheckBox":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    // Only the exact text "Yes" checks the box. Any other stored
                                    // value, such as "yes" or "1", clears it.
                                    if (this.sd[(child as Control).Name].ToString() == "Yes")
                                    {
                                        (child as CheckBox).IsChecked = true;
                                    }
                                    else
                                    {
                                        (child as CheckBox).IsChecked = false;
                                    }
                                }
                                break;
                            case "RadioButton":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    if (this.sd[(child as Control).Name].ToString() == "Yes")
                                    {
                                        (child as RadioButton).IsChecked = true;
                                    }
                                    else
                                    {
                                        (child as RadioButton).IsChecked = false;
                                    }
                                }
                                break;
                            case "ListBox":
                                {
                                    // The stored value must be integer text such as "3", the form
                                    // SyncFromUI writes.
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }
                                    (child as ListBox).SelectedIndex = int.Parse(this.sd[(child as Control).Name].ToString());
                                }
                                break;
                            case "ComboBox":
                                {
                                    if (!this.sd.ContainsKey((child as Control).Name))
                                    {
                                        continue;
                                    }

                                    (child as ComboBox).SelectedIndex = int.Parse(this.sd[(child as Control).Name].ToString());
                                }
                                break;
                            case "GroupBox":
                                {
                                    // Here the header is set before the content is synced, the
                                    // reverse of the order used in SyncFromUI.
                                    if (this.sd.ContainsKey((child as Control).Name))
                                    {
                                        (child as GroupBox).Header = this.sd[(child as Control).Name].ToString();
                                    }

                                    if ((child as GroupBox).Content is Panel)
                                    {
                                        SyncToUI((child as GroupBox).Content as Panel);// 以上次Panel
                                    }

                                }
                                break;
                            case "AutoButton":
                                {
                                    if (this.sd.ContainsKey((child as Control).Name))
                                    {
                                        (child as AutoButton).ValueText = this.sd[(child as Control).Name].ToString();
                                    }
                                }
                                break;
                            default:
                                break;
                        }
                    }
                }
            }

            // Set after the whole walk, which enables SyncFromUI from now on.
            this.bSyncedToUI = true;
        }

        /// <summary>
        /// format为json
        /// </summary>
        /// <returns>返回字符串</returns>
        public string ToJsonFormat()
        {
            string strJsonFormat = "";
            // Writes one JSON object with a string member per entry, in the map's sorted key
            // order. For example, entries a="1" and b="x" become an object with members a and b
            // holding "1" and "x".
            using (Jayrock.Json.JsonWriter jsonWriter = new Jayrock.Json.JsonTextWriter())
            {
                //写入开始object标志{
                jsonWriter.WriteStartObject();
                foreach (var item in this.sd)
                {
                    jsonWriter.WriteMember(item.Key);
                    jsonWriter.WriteString(item.Value);
                }
                //写入结尾object标志}
                jsonWriter.WriteEndObject();
                strJsonFormat = jsonWriter.ToString();
            }
            return strJsonFormat;
        }

        /// <summary>
        /// 从json Format的字符串中加载到sd中
        /// </summary>
        /// <param name="strJsonFormat">将strJsonFormat字符串导入sd</param>
        /// <returns>返回bool类型是否成功</returns>
        public bool LoadFromJsonString(string strJsonFormat)
        {
            bool bResult = false;
            try
            {
                // Parsed members are merged into the map: keys missing from the JSON keep their
                // current values. A non-string member value makes the cast throw, and the result
                // is false, but members handled before it stay applied.
                Jayrock.Json.JsonObject jsonResponse = Jayrock.Json.Conversion.JsonConvert.Import(typeof(Jayrock.Json.JsonObject), strJsonFormat) as Jayrock.Json.JsonObject;
                foreach (Jayrock.Json.JsonMember m in jsonResponse)
                {
                    this.sd[m.Name] = (string)m.Value;
                }
                bResult = true;
            }
            catch (Exception)
            {
                bResult = false;
            }
            return bResult;
        }

        /// <summary>
        /// Looks up the trimmed key and returns an empty string when it is missing. A null key
        /// makes Trim throw, which is caught here, logged as a warning, and also gives an empty
        /// string.
        /// </summary>
        public string this[string ctl]
        {
            get
            {
                string _ret = string.Empty;

                try
                {
                    if (this.sd.ContainsKey(ctl.Trim()))
                    {
                        _ret = this.sd[ctl.Trim()];
                    }
                    else
                    {
                        this.logger.warn("The key is not exist in dict:" + ctl);
                    }

                }
                catch
                {
                    this.logger.warn("Exception occured while access the key in dict:" + ctl);
                }

                return _ret;
            }
        }

        public void GetDictionary(out SortedDictionary<string, string> sd)
        {
            // The caller receives this object's own map instance, so any changes made through it
            // affect later Save, sync and JSON calls.
            sd = this.sd;
        }

        /// <summary>
        /// Keys are ordered by the default string comparer. That order is also the item order in
        /// saved files and in JSON output.
        /// </summary>
        private SortedDictionary<string, string> sd = new SortedDictionary<string, string>();
        /// <summary>
        /// Appended to the full config path to form the name of the single backup file.
        /// </summary>
        private string bkpSuffix = ".bkp";
        private string configFile = string.Empty;
        private string configParentNodeName = string.Empty;
        private string configElement = string.Empty;
        private string configKey = string.Empty;
        private string configValue = string.Empty;
        private string configTBRangeMin = string.Empty;
        private string configTBRangeMax = string.Empty;

        private readonly LoggerNet.NCLogger logger = new LoggerNet.NCLogger("mod.set");

        /// <summary>
        /// 创建可写的xml
        /// </summary>
        private void CreateXML()
        {
            // Builds a document holding only a UTF-8 declaration and an empty root element with
            // the configured name.
            XmlDocument _xml = new XmlDocument();

            XmlDeclaration _xmlndcr = _xml.CreateXmlDeclaration("1.0", "UTF-8", null);
            _xml.AppendChild(_xmlndcr);

            XmlNode _root = _xml.CreateNode(XmlNodeType.Element, this.configParentNodeName, "");
            _xml.AppendChild(_root);

            // An older backup is deleted, and the main file is then moved to the backup name, so the
            // backup always holds the last saved settings.
            string _bkpfile = this.configFile + this.bkpSuffix;
            // If this delete fails, the move below also fails, because File.Move does not
            // overwrite an existing file. The old backup then stays as it was.
            if (File.Exists(_bkpfile))
            {
                try
                {
                    File.Delete(_bkpfile);
                }
                catch (Exception e)
                {
                    logger.error("Failed to delete the backup XML File" + e.Message);
                }
            }
            try
            {
                // On the first save there is no main file yet, so the move throws. The error is
                // only logged, and the empty file is still written.
                File.Move(this.configFile, _bkpfile);
            }
            catch (Exception e)
            {
                logger.error("Failed to back up the XML File" + e.Message);
            }
            // From here until InsertRecord finishes, the main file holds only the empty root.
            _xml.Save(this.configFile);
        }

        /// <summary>
        /// 将sd中的内容插入XML
        /// </summary>
        private void InsertRecord()
        {
            XmlDocument _xml = new XmlDocument();
            _xml.XmlResolver = null;
            try
            {
                // Reads back the file CreateXML just wrote, to get a root element to append items
                // to.
                _xml.Load(this.configFile);
            }
            catch (Exception e)
            {
                logger.error("Failed to Found the XML file" + e.Message);
            }
            // Selected by the same configured name that CreateXML used for the root.
            XmlNode _root = _xml.SelectSingleNode(this.configParentNodeName);

            foreach (KeyValuePair<string, string> kvp in this.sd)
            {
                //正常项目处理方式
                XmlElement _eleitem = _xml.CreateElement(this.configElement);

                XmlElement _elekey = _xml.CreateElement(this.configKey);
                // The InnerText setter escapes XML special characters, and Load reads InnerText
                // back unescaped, so values round-trip. Keys with surrounding spaces come back
                // trimmed, though.
                _elekey.InnerText = kvp.Key.ToString();
                _eleitem.AppendChild(_elekey);

                XmlElement _elevalue = _xml.CreateElement(this.configValue);
                _elevalue.InnerText = kvp.Value.ToString();
                _eleitem.AppendChild(_elevalue);

                _root.AppendChild(_eleitem);

                // The file is rewritten after every item, so a run that stops midway keeps the
                // items already saved. With an empty map the loop never runs and the file stays an
                // empty root, which Load skips in favour of the backup when one exists.
                _xml.Save(this.configFile);
            }
        }
    }
}
