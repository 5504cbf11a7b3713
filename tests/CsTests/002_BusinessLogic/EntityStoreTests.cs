/*
 * Runs create, read, update and delete of 002's entities through the running server, checking each
 * step with a fresh query rather than the object in hand. Query flags such as
 * SendMail_MailTemplate or Action_ActionItems make a query load the linked entities along with the
 * main one. The constructor logs in before each test, and the data is shared with every class of
 * the "SipServer" collection, so the tests remove what they add or assert only on their own rows.
 * The culture test puts the thread's culture back in a finally block.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Threading;
using BusinessLogic;
using BusinessLogic.ActionItems;
using BusinessLogic.Tasks;
using Xunit;
using Action = BusinessLogic.ActionItems.Action;

namespace CsTests.BusinessLogicTests
{
    /// <summary>
    /// The entities of 002 stored through process 6 of the running stand-in server.
    /// </summary>
    [Collection("SipServer")]
    public class EntityStoreTests
    {
        /// <summary>
        /// xUnit builds a new instance per test, so each test starts logged in.
        /// </summary>
        public EntityStoreTests(SipServerFixture fx)
        {
            fx.LogIn();
        }

        [Fact]
        public void ActionItemWithMailTemplateIsCreatedReadChangedAndDeleted()
        {
            var mail = new SendMail { Mail = "team@localhost", MailTemplate = new MailTemplate { Subject = "Found", Plaintext = "New document", HtmlText = "" } };
            SendMail.CreateItem(mail);
            // CreateItem fills in both IDs, so creating the mail also created its nested template.
            Assert.NotEqual(0, mail.ID);
            Assert.NotEqual(0, mail.MailTemplate.ID);

            // The flag makes the query load the linked MailTemplate with each SendMail, which the
            // Subject checks below rely on.
            var query = new SendMail.SendMailQuery { SendMail_MailTemplate = true };
            SendMail read = query.Execute(mail.ID);
            Assert.Equal("team@localhost", read.Mail);
            Assert.Equal("Found", read.MailTemplate.Subject);

            read.Mail = "lead@localhost";
            read.MailTemplate.Subject = "Found again";
            // One UpdateItem writes both the mail and its template, as the second read shows.
            SendMail.UpdateItem(read);
            SendMail again = query.Execute(mail.ID);
            Assert.Equal("lead@localhost", again.Mail);
            Assert.Equal("Found again", again.MailTemplate.Subject);

            SendMail.DeleteItem(again);
            Assert.Null(query.Execute(mail.ID));
            // Deleting the mail leaves its template in place, still holding the last subject
            // written.
            Assert.Equal("Found again", new MailTemplate.MailTemplateQuery().Execute(mail.MailTemplate.ID).Subject);
        }

        /// <summary>
        /// An action's list sends only its changes: removed items are deleted, added ones created
        /// after the kept ones; deleting the action deletes its items.
        /// </summary>
        [Fact]
        public void ActionItemsChangeThroughTheirAction()
        {
            var action = new Action { Name = "On relevant" };
            action.ActionItems.Add(new AppendToResult { Append = true, ResultSet = new ResultSet.ResultSetQuery().Execute(1) });
            action.ActionItems.Add(new SendMail { Mail = "team@localhost" });
            Action.CreateItem(action);

            var query = new Action.ActionQuery { Action_ActionItems = true };
            Action read = query.Execute(action.ID);
            // Items come back in the order they were added and as their concrete types.
            Assert.Equal(new[] { typeof(AppendToResult), typeof(SendMail) }, read.ActionItems.GetItems().Select(i => i.GetType()));
            Assert.Equal(1, ((AppendToResult)read.ActionItems.GetItems()[0]).ResultSet.ID);

            ActionItem sendMail = read.ActionItems.GetItems()[1];
            read.ActionItems.Remove(read.ActionItems.GetItems()[0]);
            read.ActionItems.Add(new AssignToFolder { Assign = true, Folder = new Folder.FolderQuery().Execute(2) });
            Action.UpdateItem(read);

            Action changed = query.Execute(action.ID);
            Assert.Equal(new[] { typeof(SendMail), typeof(AssignToFolder) }, changed.ActionItems.GetItems().Select(i => i.GetType()));
            // The kept SendMail has the same ID as before, so the update left it alone instead of
            // deleting and recreating it, and the new AssignToFolder follows it.
            Assert.Equal(sendMail.ID, changed.ActionItems.GetItems()[0].ID);

            Action.DeleteItem(changed);
            Assert.Null(query.Execute(action.ID));
            // Deleting the action also deleted its remaining item.
            Assert.Null(new SendMail.SendMailQuery().Execute(sendMail.ID));
        }

        [Fact]
        public void ChangingADeletedEntityFailsWithTheServersMessage()
        {
            var template = new MailTemplate { Subject = "Gone", Plaintext = "", HtmlText = "" };
            MailTemplate.CreateItem(template);
            MailTemplate.DeleteItem(template);
            template.Subject = "Back";
            var ex = Assert.Throws<Exception>(() => MailTemplate.UpdateItem(template));
            // The server's refusal surfaces as a plain Exception carrying its text, built from the
            // type name and ID; an ID of 7 would give "MailTemplate 7 not found".
            Assert.Equal("MailTemplate " + template.ID + " not found", ex.Message);
        }

        /// <summary>The period goes over the wire in invariant format; a comma-decimal culture reads it alike.</summary>
        [Fact]
        public void FractionalPeriodReadsBackUnderACommaDecimalCulture()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            // de-DE writes 2.5 as "2,5", so a period formatted or parsed with the current culture
            // would come back wrong here.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                var search = new AutoSearch { Name = "Every 2.5 seconds", Comment = "", Period = TimeSpan.FromSeconds(2.5) };
                AutoSearch.CreateItem(search);
                // Both the object CreateItem filled in and a fresh read must keep the half second.
                Assert.Equal(TimeSpan.FromSeconds(2.5), search.Period);
                Assert.Equal(TimeSpan.FromSeconds(2.5), new AutoSearch.AutoSearchQuery().Execute(search.ID).Period);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        /// <summary>A task's statuses are links of their own: written as references of both ends.</summary>
        [Fact]
        public void TaskStatusLinksAreCreatedAndDeleted()
        {
            var query = new Task.TaskQuery { Task_AvailableStatus = true };
            var link = new TaskStatusRel { Task = query.Execute(2), TaskStatus = new TaskStatus.TaskStatusQuery().Execute(3) };
            TaskStatusRel.CreateItem(link);
            // Task 2 starts with statuses 1 and 4; the new link is listed last.
            Assert.Equal(new[] { 1, 4, 3 }, query.Execute(2).AvailableStatus.GetItems().Select(s => s.ID));

            TaskStatusRel.DeleteItem(link);
            // Deleting the link removes only that status from the task, leaving 1 and 4.
            Assert.Equal(new[] { 1, 4 }, query.Execute(2).AvailableStatus.GetItems().Select(s => s.ID));
        }
    }
}
