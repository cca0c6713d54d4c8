using SelreTec;

/// <summary>
/// These internal delegates sit in the global namespace and match the public SelreTec delegates in
/// signature only. Delegate types are never interchangeable, so an instance of one must be wrapped,
/// not cast, to become the other.
/// </summary>
internal delegate void AlphaDataEventHandler(object sender, AlphaDataEventArgs e);
internal delegate void MultiDigitEventHandler(object sender, MultiDigitEventArgs e);
internal delegate void MultiDigitTestDataEventHandler(object sender, MultiDigitTestDataEventArgs e);
internal delegate void PresentationEventHandler(object sender, PresentationEventArgs e);
/// <summary>
/// The args type is QuestionsEventArgs, plural, unlike the delegate name.
/// </summary>
internal delegate void QuestionEventHandler(object sender, QuestionsEventArgs e);
internal delegate void ResponseEventHandler(object sender, ResponseEventArgs e);
/// <summary>
/// Single-digit entries have only this test-data signature here.
/// </summary>
internal delegate void SingleDigitTestDataEventHandler(object sender, SingleDigitTestDataEventArgs e);
internal delegate void UserDataEventHandler(object sender, UserDataEventArgs e);

namespace SelreTec
{
    // Presentation
    public delegate void presentationEventHandler(object sender, PresentationEventArgs e);
    // Question
    public delegate void questionEventHandler(object sender, QuestionsEventArgs e);
    // Response
    public delegate void responseEventHandler(object sender, ResponseEventArgs e);
    // UserData
    public delegate void userDataEventHandler(object sender, UserDataEventArgs e);
    // AlphaData
    public delegate void alphaDataEventHandler(object sender, AlphaDataEventArgs e);
    // SingleDigit
    public delegate void singleDigitTestDataEventHandler(object sender, SingleDigitTestDataEventArgs e);
    // MultiDigit
    public delegate void multiDigitEventHandler(object sender, MultiDigitEventArgs e);
    // MultiDigitTestData
    public delegate void multiDigitTestDataEventHandler(object sender, MultiDigitTestDataEventArgs e);

}
