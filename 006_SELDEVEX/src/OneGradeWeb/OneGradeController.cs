namespace OneGradeWeb
{

}
