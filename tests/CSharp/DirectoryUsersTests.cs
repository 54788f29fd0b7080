/*
 * Checks that a user's name and notes read back unchanged from the usersInfoXml parameter that
 * both the group call and the role call leave in the engine's parameter list, so the XML must
 * carry the apostrophe, the ampersand and the angle brackets escaped.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using nsoftware.core;
using Xunit;

namespace WOClient.Tests
{
    /// <summary>
    /// The user XML that the SharePoint core's directory calls hand to their engine.
    /// </summary>
    public class DirectoryUsersTests
    {
        [Fact]
        public void UserValuesReadBackFromTheGroupAndRoleXml()
        {
            var directory = new DirectoryClient(null, null);
            directory.SetUrl("http://sharepoint.example/");
            var user = new ibr30eb();
            user.e("Pat O'Brien");
            user.b("<Sales & Support>");
            directory.GetUsers().Add(user);
            // The list is fetched once and read after each call, and Single then also requires
            // each call to leave just one usersInfoXml entry.
            var sent = (List<KeyValuePair<string, string>>) typeof(ibr30ew).GetField("parameters", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(directory);
            foreach (Action<string> add in new Action<string>[] { directory.AddUsersToGroup, directory.AddUsersToRole })
            {
                add("Readers");
                XElement xml = XElement.Parse(sent.Single(p => p.Key == "usersInfoXml").Value).Element("User");
                Assert.Equal("Pat O'Brien", (string) xml.Attribute("Name"));
                Assert.Equal("<Sales & Support>", (string) xml.Attribute("Notes"));
            }
        }
    }
}
