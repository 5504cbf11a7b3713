/*
 * Drives the workflow view models against the running server. Each test edits through one view
 * model, saves, then checks a freshly built view model, so the assertions rest on what came back
 * rather than on the objects just edited. The fixture is shared by every class in the "SipServer"
 * collection, and the constructor logs in before each test. Both tests that create or change a
 * task undo it in a finally block, so later tests start from the same task rows.
 */
using System;
using System.Linq;
using ActionItems.ViewModels;
using ActionItems.ViewModels.AutoSearch;
using Xunit;

namespace CsTests.ActionItemsTests
{
    /// <summary>
    /// The view models of the workflow windows against the running stand-in server (the windows
    /// themselves are WPF, which does not run under Mono).
    /// </summary>
    [Collection("SipServer")]
    public class ViewModelTests
    {
        /// <summary>
        /// xUnit builds a new instance for every test, so the login runs once per test.
        /// </summary>
        public ViewModelTests(SipServerFixture fx)
        {
            fx.LogIn();
        }

        /// <summary>A new rule as the window adds one (its WPF parts aside), saved with the window.</summary>
        [Fact]
        public void WorkflowRuleIsStoredAndListed()
        {
            var window = new TaskFolderEventWindowViewModel();
            // The rule takes the last task the window offers; the test later expects that task to
            // be named "Evaluation", so it depends on the order of the server's data.
            var model = new BusinessLogic.Tasks.TaskFolderEvent { Task = window.AvailableTaskFilter.Last().Task, Action = new BusinessLogic.ActionItems.Action() };
            var rule = new TaskFolderEventViewModel(model, window);
            window.AllTaskFolderEvents.Add(rule);
            rule.InStatus = rule.InAvailableStatus.Single(s => s.Name == "Evaluated");
            rule.Action.Name = "On evaluated";
            // The test expects this one empty item to be saved and to come back as an
            // AppendToResultViewModel.
            rule.Action.AddEmptyItem();
            window.Save();

            // Single also fails if the save stored the rule twice or not at all.
            TaskFolderEventViewModel listed = new TaskFolderEventWindowViewModel().AllTaskFolderEvents.Single(e => e.Action.Name == "On evaluated");
            Assert.Equal("Evaluation", listed.InTask.Name);
            Assert.Equal("Evaluated", listed.InStatus.Name);
            Assert.IsType<AppendToResultViewModel>(Assert.Single(listed.Action.Items).Item);
        }

        /// <summary>A rule on a task that no process lists (as a removed one): the window still loads it.</summary>
        [Fact]
        public void RuleOnUnlistedTaskIsListed()
        {
            var task = new BusinessLogic.Tasks.Task { Text = "Unlisted" };
            // The task is created on its own, tied to no process, so the window has it among none
            // of its choices.
            BusinessLogic.Tasks.Task.CreateItem(task);
            try
            {
                BusinessLogic.Tasks.TaskFolderEvent.CreateItem(new BusinessLogic.Tasks.TaskFolderEvent { Task = task, Action = new BusinessLogic.ActionItems.Action { Name = "On unlisted" } });
                TaskFolderEventViewModel listed = new TaskFolderEventWindowViewModel().AllTaskFolderEvents.Single(e => e.Action.Name == "On unlisted");
                // The rule still loads, but InTask stays null because the task is not among the
                // tasks the window offers.
                Assert.Null(listed.InTask);
            }
            finally
            {
                // The created task is removed even when an assertion fails, so other tests do not
                // see an extra task.
                BusinessLogic.Tasks.Task.DeleteItem(task);
            }
        }

        [Fact]
        public void MonitoringIsStoredAndListed()
        {
            var window = new AutoSearchWindowViewModel();
            AutoSearch2ViewModel monitoring = window.AddAutoSearch1();
            monitoring.Search = window.AvailableSearch.Single(s => s.Model.ID == 1);
            // The test expects the fifth schedule entry to be stored as a period of one day, and
            // Assert.Same below checks that the read-back period is mapped onto the very entry at
            // index 4 of the new list.
            monitoring.SelectedSchedule = monitoring.AvailableSchedule[4];
            monitoring.Action.AddEmptyItem();
            window.Save();

            // The ID was assigned by the save, so it finds just this monitoring among any others.
            var listed = new AutoSearchWindowViewModel().AutoSearchItems.OfType<AutoSearch2ViewModel>().Single(a => a.Model.ID == monitoring.Model.ID);
            Assert.Equal("Solar mounting rails", listed.Search.Name);
            Assert.Equal(TimeSpan.FromDays(1), listed.Model.Period);
            Assert.Same(listed.AvailableSchedule[4], listed.SelectedSchedule);
            Assert.IsType<AppendToResultViewModel>(Assert.Single(listed.Action.Items).Item);
        }

        [Fact]
        public void WorkflowHistoryComesBackInOrder()
        {
            var history = new WorkFlowHistoryWindowViewModel();
            history.Load(100, 1);
            // The expected steps, statuses, user and task all come from the server's data for
            // these arguments.
            Assert.Equal(new[] { 1, 2 }, history.WorkFlows.Select(w => w.step));
            Assert.Equal(new[] { "Open", "Relevant" }, history.WorkFlows.Select(w => w.Status.Name));
            Assert.Equal("Chris Colleague", history.WorkFlows[1].LastModifiedUser.DisplayName);
            Assert.Equal("Screening", history.WorkFlows[1].Task.Name);
            Assert.Equal("Relevant", Assert.Single(history.WorkFlows[1].UserItems).Status.Name);
        }

        /// <summary>History of a task that no process lists any more: its steps load without task and status.</summary>
        [Fact]
        public void WorkflowHistoryOfUnlistedTaskLoads()
        {
            // Unlinking task 1 from its process and saving it turns it into a task that no process
            // lists; the old process is kept so the finally block can restore it.
            var screening = new BusinessLogic.Tasks.Task.TaskQuery { Task_Process = true }.Execute(1);
            var process = screening.Process;
            screening.Process = null;
            BusinessLogic.Tasks.Task.UpdateItem(screening);
            try
            {
                var history = new WorkFlowHistoryWindowViewModel();
                history.Load(100, 1);
                Assert.Equal(new[] { 1, 2 }, history.WorkFlows.Select(w => w.step));
                // With the task unlisted its statuses can't be resolved, so every step loads with
                // a null Status instead of failing.
                Assert.All(history.WorkFlows, w => Assert.Null(w.Status));
            }
            finally
            {
                screening.Process = process;
                BusinessLogic.Tasks.Task.UpdateItem(screening);
            }
        }
    }
}
