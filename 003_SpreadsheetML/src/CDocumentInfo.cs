/*
 * Holds workbook summary metadata as plain strings and turns it into SpreadsheetML
 * document-property elements. A caller fills any subset of the properties, then passes an
 * "o:DocumentProperties" tag to SetValues. SetValues appends one "o:"-prefixed child element for
 * each property that is neither null nor empty. The strings go into the element text exactly as
 * given, with no parsing or formatting, so counts, dates and times must already be in the text
 * form the reader expects. Writing does not change any property, so the same instance can be
 * written more than once.
 */
using System;
using XMLTag;

namespace SpreadsheetML
{
    /// <summary>
    /// Every property is an auto-property with no validation. A null or empty value is the only way
    /// to leave an element out.
    /// </summary>
    public class CDocumentInfo
    {
        /// <summary>
        /// Title and the other text properties are written as element text. Whitespace-only strings
        /// count as set, because only null and "" are skipped.
        /// </summary>
        public string Title { get; set; }
        public string Subject { get; set; }
        public string Author { get; set; }
        public string Keywords { get; set; }
        public string Description { get; set; }
        public string LastAuthor { get; set; }
        public string Revision { get; set; }
        public string AppName { get; set; }
        /// <summary>
        /// TotalTime, LastPrinted, Created and LastSaved hold text only. No date or duration
        /// conversion happens anywhere in this class.
        /// </summary>
        public string TotalTime { get; set; }
        public string LastPrinted { get; set; }
        public string Created { get; set; }
        public string LastSaved { get; set; }
        /// <summary>
        /// Pages, Words, Characters, Bytes, Lines, Paragraphs and CharactersWithSpaces are strings
        /// rather than numbers. A value such as "12" is written exactly as typed, and nothing
        /// checks that it is numeric.
        /// </summary>
        public string Pages { get; set; }
        public string Words { get; set; }
        public string Characters { get; set; }
        public string Category { get; set; }
        public string PresentationFormat { get; set; }
        public string Manager { get; set; }
        public string Company { get; set; }
        public string Guid { get; set; }
        public string HyperlinkBase { get; set; }
        public string Bytes { get; set; }
        public string Lines { get; set; }
        public string Paragraphs { get; set; }
        public string CharactersWithSpaces { get; set; }
        public string Version { get; set; }

        /// <summary>
        /// Appends to parentTag.ChildTags without clearing it, so calling this twice on the same
        /// tag produces every set element twice. The children always come out in alphabetical order
        /// of element name, from AppName first to Words last, whatever order the properties were
        /// assigned in.
        /// </summary>
        public void SetValues(CXMLTag parentTag)
        {
            // Any other tag name makes the call a silent no-op.
            // CSpreadsheetMLDocument.WriteDocument creates a tag with exactly this name before
            // calling here.
            if (parentTag.TagName == "o:DocumentProperties")
            {
                // Every block below follows the same pattern: skip when null or empty, otherwise
                // create the element, copy the text and append it. For example, AppName "Tool"
                // yields one o:AppName child whose text is "Tool", while an AppName of "" yields
                // nothing.
                if (this.AppName != null && this.AppName != "")
                {
                    CXMLTag AppNameTag = new CXMLTag("o:AppName");
                    AppNameTag.Text = this.AppName;
                    parentTag.ChildTags.Add(AppNameTag);
                }

                if (this.Author != null && this.Author != "")
                {
                    CXMLTag AuthorTag = new CXMLTag("o:Author");
                    AuthorTag.Text = this.Author;
                    parentTag.ChildTags.Add(AuthorTag);
                }


                // Bytes is copied as text, so a value such as "2048" appears unchanged, and a
                // non-numeric value is written just the same.
                if (this.Bytes != null && this.Bytes != "")
                {
                    CXMLTag BytesTag = new CXMLTag("o:Bytes");
                    BytesTag.Text = this.Bytes;
                    parentTag.ChildTags.Add(BytesTag);
                }
             
                if (this.Category != null && this.Category != "")
                {
                    CXMLTag CategoryTag = new CXMLTag("o:Category");
                    CategoryTag.Text = this.Category;
                    parentTag.ChildTags.Add(CategoryTag);
                }
              
                if (this.Characters != null && this.Characters != "")
                {
                    CXMLTag CharactersTag = new CXMLTag("o:Characters");
                    CharactersTag.Text = this.Characters;
                    parentTag.ChildTags.Add(CharactersTag);
                }
             
                if (this.CharactersWithSpaces != null && this.CharactersWithSpaces != "")
                {
                    CXMLTag CharactersWithSpacesTag = new CXMLTag("o:CharactersWithSpaces");
                    CharactersWithSpacesTag.Text = this.CharactersWithSpaces;
                    parentTag.ChildTags.Add(CharactersWithSpacesTag);
                }
             
               if (this.Company != null && this.Company != "")
                {
                    CXMLTag CompanyTag = new CXMLTag("o:Company");
                    CompanyTag.Text = this.Company;
                    parentTag.ChildTags.Add(CompanyTag);
                }
             
                // Created is copied verbatim. A caller who wants a particular timestamp layout
                // must format the string before assigning it.
                if (this.Created != null && this.Created != "")
                {
                    CXMLTag CreatedTag = new CXMLTag("o:Created");
                    CreatedTag.Text = this.Created;
                    parentTag.ChildTags.Add(CreatedTag);
                }

                if (this.Description != null && this.Description != "")
                {
                    CXMLTag DescriptionTag = new CXMLTag("o:Description");
                    DescriptionTag.Text = this.Description;
                    parentTag.ChildTags.Add(DescriptionTag);
                }

                // Guid is treated as ordinary text, and its format is not checked.
                if (this.Guid != null && this.Guid != "")
                {
                    CXMLTag GuidTag = new CXMLTag("o:Guid");
                    GuidTag.Text = this.Guid;
                    parentTag.ChildTags.Add(GuidTag);
                }
                      
                // HyperlinkBase is likewise written as given, with no check that it forms a valid
                // location.
                if (this.HyperlinkBase != null && this.HyperlinkBase != "")
                {
                    CXMLTag HyperlinkBaseTag = new CXMLTag("o:HyperlinkBase");
                    HyperlinkBaseTag.Text = this.HyperlinkBase;
                    parentTag.ChildTags.Add(HyperlinkBaseTag);
                }

                if (this.Keywords != null && this.Keywords != "")
                {
                    CXMLTag KeywordsTag = new CXMLTag("o:Keywords");
                    KeywordsTag.Text = this.Keywords;
                    parentTag.ChildTags.Add(KeywordsTag);
                }
                      
               if (this.LastAuthor != null && this.LastAuthor != "")
                {
                    CXMLTag LastAuthorTag = new CXMLTag("o:LastAuthor");
                    LastAuthorTag.Text = this.LastAuthor;
                    parentTag.ChildTags.Add(LastAuthorTag);
                }
                      
               // LastPrinted, like the other timestamps, is only skipped when null or empty, so
               // any other text is written, even text that is not a time.
               if (this.LastPrinted != null && this.LastPrinted != "")
                {
                    CXMLTag LastPrintedTag = new CXMLTag("o:LastPrinted");
                    LastPrintedTag.Text = this.LastPrinted;
                    parentTag.ChildTags.Add(LastPrintedTag);
                }
                      
                if (this.LastSaved != null && this.LastSaved != "")
                {
                    CXMLTag LastSavedTag = new CXMLTag("o:LastSaved");
                    LastSavedTag.Text = this.LastSaved;
                    parentTag.ChildTags.Add(LastSavedTag);
                }
 
                // Lines, Pages and Paragraphs are each written independently. Setting one does not
                // require or derive the others.
                if (this.Lines != null && this.Lines != "")
                {
                    CXMLTag LinesTag = new CXMLTag("o:Lines");
                    LinesTag.Text = this.Lines;
                    parentTag.ChildTags.Add(LinesTag);
                }
                    
                if (this.Manager != null && this.Manager != "")
                {
                    CXMLTag ManagerTag = new CXMLTag("o:Manager");
                    ManagerTag.Text = this.Manager;
                    parentTag.ChildTags.Add(ManagerTag);
                }
                    
                if (this.Pages != null && this.Pages != "")
                {
                    CXMLTag PagesTag = new CXMLTag("o:Pages");
                    PagesTag.Text = this.Pages;
                    parentTag.ChildTags.Add(PagesTag);
                }
                      

                if (this.Paragraphs != null && this.Paragraphs != "")
                {
                    CXMLTag ParagraphsTag = new CXMLTag("o:Paragraphs");
                    ParagraphsTag.Text = this.Paragraphs;
                    parentTag.ChildTags.Add(ParagraphsTag);
                }
                      
                if (this.PresentationFormat != null && this.PresentationFormat != "")
                {
                    CXMLTag PresentationFormatTag = new CXMLTag("o:PresentationFormat");
                    PresentationFormatTag.Text = this.PresentationFormat;
                    parentTag.ChildTags.Add(PresentationFormatTag);
                }

                if (this.Revision != null && this.Revision != "")
                {
                    CXMLTag RevisionTag = new CXMLTag("o:Revision");
                    RevisionTag.Text = this.Revision;
                    parentTag.ChildTags.Add(RevisionTag);
                }
                        
               if (this.Subject != null && this.Subject != "")
                {
                    CXMLTag SubjectTag = new CXMLTag("o:Subject");
                    SubjectTag.Text = this.Subject;
                    parentTag.ChildTags.Add(SubjectTag);
                }
                        
               // Title sits near the end of the output because of the alphabetical ordering, not
               // at the top.
               if (this.Title != null && this.Title != "")
                {
                    CXMLTag TitleTag = new CXMLTag("o:Title");
                    TitleTag.Text = this.Title;
                    parentTag.ChildTags.Add(TitleTag);
                }
                        
               if (this.TotalTime != null && this.TotalTime != "")
                {
                    CXMLTag TotalTimeTag = new CXMLTag("o:TotalTime");
                    TotalTimeTag.Text = this.TotalTime;
                    parentTag.ChildTags.Add(TotalTimeTag);
                }
 
                if (this.Version != null && this.Version != "")
                {
                    CXMLTag VersionTag = new CXMLTag("o:Version");
                    VersionTag.Text = this.Version;
                    parentTag.ChildTags.Add(VersionTag);
                }
                        
                // Words is the last element appended. The method returns nothing and leaves the
                // caller to attach parentTag to the workbook.
                if (this.Words != null && this.Words != "")
                {
                    CXMLTag WordsTag = new CXMLTag("o:Words");
                    WordsTag.Text = this.Words;
                    parentTag.ChildTags.Add(WordsTag);
                }
                        
            }
        }

    }
}
