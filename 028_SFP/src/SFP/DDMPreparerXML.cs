/*
 * Keeps a list of preparer records (name, login, password, account number) that is loaded from an
 * encrypted XML file and written back the same way. The constructor decrypts the file with a fixed
 * key, parses it into an XDocument and fills the list through GetDDMPreparerList. If the file is
 * absent, the list simply stays empty. LookupDDMPreparer and AddDDMPreparer read and change only
 * that in-memory list, so changes reach disk only when SaveDDMPreparerList re-encrypts the list to
 * the same path with the same key.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Xml.Linq;


namespace SFP
{

    public class DDMPreparerXML
    {
        private string _DDMPreparerFile;  
        private XDocument _xdoc = new XDocument();
        private List<DDMPreparer> _DDMPreparerList = new List<DDMPreparer>();
        /// <summary>
        /// Collects a marker after each load step, so the exception thrown by the constructor shows
        /// how far loading got before it failed.
        /// </summary>
        private string errorlog = string.Empty ;
       
        public DDMPreparerXML(string  path)
        {                    
            _DDMPreparerFile = path;
            errorlog = errorlog + " _DDMPreparerFile: " + path ;
            if (File.Exists(path))
            { 
                try
                {
                    FileStream fIn = new FileStream(path, FileMode.Open);
                    errorlog = errorlog + " file stream opened ";
                 
                    MemoryStream mOut = new MemoryStream();
                    // Decrypts with the same key string that SaveDDMPreparerList encrypts with;
                    // the two must match for a saved file to load again.
                    FileEncryption.DecryptMemoryStream(fIn, ref mOut, "PREPARER_FILE_KEY_PLACEHOLDER");
                    fIn.Close();
                    errorlog = errorlog + " file decrypted ";

                    string s = Encoding.Default.GetString(mOut.ToArray());
                    mOut.Dispose();
                    errorlog = errorlog + " file turned into xml ";
                    using (StringReader strReader = new StringReader(s))
                    {
                        _xdoc = XDocument.Load(strReader);
                        strReader.Dispose();
                    }
                    errorlog = errorlog + " xml loaded ";
                    _DDMPreparerList = GetDDMPreparerList();
                }
                catch (Exception e)
                {
                    // Any failure in decrypting, decoding, parsing or building the list surfaces
                    // as one exception carrying the original message plus the step log.
                    throw new Exception("DDMPreparer Instantiation: " + e.Message + " log: " + errorlog);
                }
            }
        }
     
        public  DDMPreparer LookupDDMPreparer (string name, int acctnum )
        {
            DDMPreparer DDMPrep;
            try
            {
                // SingleOrDefault throws when two entries share both name and account number, and
                // the catch then retries by name alone. If that also matches more than one entry,
                // the result is null. Example: with ("A",1) and ("A",2) stored, a lookup of
                // ("A",2) returns the second; a lookup of ("A",3) finds no exact match, the name
                // query throws, and the method returns null.
                DDMPrep = _DDMPreparerList.Where(n => n.name.Equals(name) && n.acctnum.Equals(acctnum)).SingleOrDefault();
                if (DDMPrep == null)
                    DDMPrep = _DDMPreparerList.Where(n => n.name.Equals(name)).SingleOrDefault();
            }
            catch
            {
                try
                {
                    DDMPrep = _DDMPreparerList.Where(n => n.name.Equals(name)).SingleOrDefault();
                }
                catch
                {
                    DDMPrep = null;
                }
            }
            
            return DDMPrep ;
        }

        public void AddDDMPreparer(DDMPreparer newPreparer)
        {
            // Because lookup falls back to name only, adding ("A",2) when only ("A",1) exists
            // removes ("A",1) and stores ("A",2) in its place.
            DDMPreparer foundPreparer = LookupDDMPreparer(newPreparer.name, newPreparer.acctnum);
            if (foundPreparer != null) // remove original preparer object
            {
                _DDMPreparerList.Remove(foundPreparer);
            }
            _DDMPreparerList.Add(newPreparer);
        }

        private List<DDMPreparer> GetDDMPreparerList()
        {
            List<DDMPreparer> prepList = new List<DDMPreparer>();

            try
            {
                // Reads every Preparer element at any depth; a missing name, login or pwd
                // attribute, or an acctnum that is missing or not an int, throws here.
                prepList = _xdoc.Descendants("Preparer").Select(
                a => new DDMPreparer
                {
                    name = a.Attribute("name").Value,
                    login = a.Attribute("login").Value,
                    pwd = a.Attribute("pwd").Value,
                    acctnum = Convert.ToInt32(a.Attribute("acctnum").Value)
                }).ToList();
            }
            catch (Exception e )
            {
                // The retry sets acctnum to 0 for every entry, so one bad account number zeroes
                // all of them. If the retry fails too, the first error's message is rethrown.
                try
                {
                    prepList = _xdoc.Descendants("Preparer").Select(
                    a => new DDMPreparer
                    {
                        name = a.Attribute("name").Value,
                        login = a.Attribute("login").Value,
                        pwd = a.Attribute("pwd").Value,
                        acctnum =  0
                    }).ToList();
                }
                catch 
                {
                    throw new System.Exception(e.Message );
                }
            }

            return prepList;
        }

        public void SaveDDMPreparerList()
        {
            // Writes the same element and attribute names that GetDDMPreparerList reads back; an
            // entry with a null name, login or pwd makes the XAttribute constructor throw.
            XElement xel = new XElement("Preparers",
              from d in _DDMPreparerList
              select new XElement("Preparer",
               new XAttribute("name", d.name),
               new XAttribute("login", d.login),
               new XAttribute("pwd", d.pwd),
               new XAttribute("acctnum", d.acctnum)));

// Create File

  MemoryStream mStream = new MemoryStream(Encoding.Default.GetBytes(xel.ToString()));

            

  FileEncryption.EncryptMemoryStream(mStream, _DDMPreparerFile, "PREPARER_FILE_KEY_PLACEHOLDER");
        }
    }
}
