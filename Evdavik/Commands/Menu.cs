/*
 * Describes a menu tree for XML serialization and builds tool strip items from it. CreateMenuItem
 * turns a "-" label or name into a separator and registers a plain command name with the agent's
 * command of that name. It then builds children in order, recursing into their own children.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using Evdavik.GlobalRes;

namespace Evdavik.Commands
{
    [ConfigFile("MainMenu", "Menu", typeof(Menu))]
    public class Menu
    {
        [XmlAttribute]
        public string name { get; set; }
        [XmlAttribute]
        public string command { get; set; }
        [XmlAttribute]
        public string label { get; set; }

        [XmlElement("Menu")]
        public Menu[] childs;

        public ToolStripItem CreateMenuItem(CommandAgent agent)
        {
            if (label == "-" || name == "-")
                return new ToolStripSeparator();

            ToolStripMenuItem menu = new ToolStripMenuItem();
            if (!string.IsNullOrEmpty(command))
            {
                // A command containing "://" is a link. It gets its own command under a new GUID
                // name, so each link item has a private handler. The item is added first while
                // disabled, and assigning Handler then wires and enables it.
                if (command.Contains("://"))
                {
                    string cdname = Guid.NewGuid().ToString();
                    LinkItemHandler handler = new LinkItemHandler(command);

                    agent[cdname].AddItem(menu);
                    agent[cdname].Handler = handler.OnClick;
                    agent[cdname].keep = handler;
                }
                else
                    agent[command].AddItem(menu);
            }

            menu.Name = name;
            menu.Text = label;

            if (childs != null)
            {
                foreach (Menu child in childs)
                    menu.DropDownItems.Add(child.CreateMenuItem(agent));
            }

            return menu;
        }
    }
}
